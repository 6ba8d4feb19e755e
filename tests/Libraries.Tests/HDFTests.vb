Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports dalbeno.DalbeNo

Public Class HDFTests
    <Fact>
    Public Sub GETENTbox_spans_all_entities()
        NewDrawing()
        Dim pmin, pmax As Point3d
        ' Extents combine both entities: x -4 and y 20 come from the line, y 0 and x 10 from the
        ' closed polyline.
        Dim ents As New List(Of Entity) From {Poly(True, 0, 0, 10, 0, 10, 5), New Line(New Point3d(-4, 2, 0), New Point3d(3, 20, 0))}
        ' With entities given, GETENTbox returns Nothing and writes the box through its ByRef
        ' points.
        Assert.Null(New HDF().GETENTbox(ents, pmin, pmax))
        Assert.Equal(New Point3d(-4, 0, 0), pmin)
        Assert.Equal(New Point3d(10, 20, 0), pmax)
    End Sub

    <Fact>
    Public Sub GETENTbox_of_nothing_gives_an_empty_array_and_leaves_the_points()
        NewDrawing()
        Dim pmin = New Point3d(1, 1, 0), pmax = New Point3d(2, 2, 0)
        ' An empty list yields an empty Point3d array instead of Nothing.
        Assert.Empty(CType(New HDF().GETENTbox(New List(Of Entity), pmin, pmax), Point3d()))
        Assert.Equal(New Point3d(1, 1, 0), pmin)
    End Sub

    <Fact>
    Public Sub getARCcenter_gives_the_middle_of_the_bulged_segment()
        Dim p = Poly(False, 0, 0, 10, 0)
        p.SetBulgeAt(0, 1)  ' a half circle below the chord (counter-clockwise from 0,0 to 10,0)
        Dim mid = New HDF().getARCcenter(p.GetArcSegment2dAt(0), p.GetPoint3dAt(0), p.GetPoint3dAt(1))
        ' Bulge 1 on the 10-long chord is a half circle of radius 5, so the point returned is the
        ' arc's midpoint (5, -5), not its centre (5, 0).
        Assert.Equal(5, mid.X, 6)
        Assert.Equal(-5, mid.Y, 6)
    End Sub

    <Fact>
    Public Sub GETM3D_scales_the_larger_side_to_the_width_and_moves_the_middle()
        Dim sm, tm As Matrix3d, s As Double
        Call New HDF().GETM3D(Poly(True, 0, 0, 40, 0, 40, 10, 0, 10), New Point3d(100, 100, 0), 20, sm, tm, s)
        ' The larger side, 40, is scaled to the width 20, giving 0.5.
        Assert.Equal(0.5, s, 9)
        ' Scaling by sm and then moving by tm carries the rectangle's middle (20, 5) onto the
        ' target point.
        Assert.Equal(New Point3d(100, 100, 0), New Point3d(20, 5, 0).TransformBy(sm).TransformBy(tm))
    End Sub
End Class
