Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports HdRouting

''' <summary>jmk's route unfolding, run behind the key check from getpolyortext.</summary>
Public Class RouteTests
    ''' <summary>jmk's page, with the values 012's REHDSET writes.</summary>
    Private Shared ReadOnly Page18 As XElement =
        <Page18 Along="1" Alcor="1" Tal="2" EX="0" EXvalue="50" NUM="1" Prefix="A" Texthight="5" Smtt="20" Cnt="5" Hbex="0" HbexValue="5" HbG="0" HbGValue="2" CNCN="0" ROJoin="0" ROJoinPC="0" CirSn="0" ROJoinCir="0" Link="1" CIRsegmentation="2" CIRbend="0" CIRbend_Section="30" Rendering="1" Start="1" LenAndSet="1" ArcLenght="50"/>

    ''' <summary>A section (red face, white partner 2 inside: each half of the numbers) and the path, selected, then the placement point.</summary>
    Private Shared Function Drawing(path As Entity, ParamArray section As Double()) As Database
        Return Drawing({path}, section)
    End Function

    ''' <summary>As above, the path first among the entities selected with the section.</summary>
    Private Shared Function Drawing(selected As Entity(), section As Double()) As Database
        Dim db = NewDrawing()
        Dim red = Poly(False, section.Take(section.Length \ 2).ToArray())
        Dim white = Poly(False, section.Skip(section.Length \ 2).ToArray())
        red.ColorIndex = 1 : white.ColorIndex = 7 : selected(0).ColorIndex = 3
        Host.Feed(Add(db, New Entity() {red, white}.Concat(selected).ToArray()), "0,-2000")
        Return db
    End Function

    ''' <summary>A path along +X for 800, a quarter bend of radius 200, then up for 600.</summary>
    Private Shared Function BentPath() As Polyline
        Dim path = Poly(False, 0, 60, 800, 60, 1000, 260, 1000, 860)
        path.SetBulgeAt(1, Math.Tan(Math.PI / 8))
        Return path
    End Function

    ''' <summary>The bent path with an L section's corner on its start.</summary>
    Private Shared Function BentRoute() As Database
        Return Drawing(BentPath(), 40, 60, 0, 60, 0, 0, 40, 58, 2, 58, 2, 0)
    End Function

    ''' <summary>jmk in the edge mode along; tal 1 joins the pieces inward, 2 (REHDSET's) outward; join 1 turns Join on.</summary>
    Private Shared Sub Run(along As Integer, Optional tal As Integer = 2, Optional join As Integer = 0)
        Dim page As New XElement(Page18)
        page.@Tal = tal
        page.@ROJoin = join
        WithSettings(Defaults(page), Sub() Call New route_open With {.along = along}.getpolyortext())
    End Sub

    Private Shared Function Measured(db As Database) As List(Of Double)
        Return All(Of Dimension)(db).Select(Function(d) Math.Round(d.Measurement, 2)).ToList()
    End Function

    <Fact>
    Public Sub Jmk_unfolds_each_path_segment_into_strips_with_dimensions()
        Dim db = BentRoute()
        Run(1)
        Dim texts = All(Of MText)(db).Select(Function(t) t.Contents).ToList()
        Assert.Equal(2, texts.Where(Function(t) t = "A").Count())    ' on the path and on its strip
        Assert.Equal(2, texts.Where(Function(t) t = "B").Count())    ' on the path and as the bend's sheet title
        Assert.Contains("C", texts)
        Dim dims = Measured(db)
        Assert.Contains(800.0, dims)                                  ' the straights keep the path's lengths
        Assert.Contains(600.0, dims)
        Assert.Contains(Math.Round(Math.PI / 2 * 201, 2), dims)       ' the bend's strip: the quarter bend at the sheet's middle
        Assert.Single(All(Of Entity)(db).OfType(Of SweptSurface)())
    End Sub

    <Fact>
    Public Sub Jmk1_and_jmk2_give_the_bend_joint_to_opposite_pieces()
        Dim db1 = BentRoute()
        Run(1)
        Dim one = Measured(db1)
        Dim db2 = BentRoute()
        Run(2)
        Dim two = Measured(db2)
        ' The bend's strip and fan: jmk1 gives the strip the 2 of the joint, jmk2 the fan.
        Assert.Contains(40.0, one) : Assert.Contains(58.0, one)
        Assert.Contains(38.0, two) : Assert.Contains(60.0, two)
        Assert.DoesNotContain(38.0, one)
        Assert.DoesNotContain(58.0, two)
    End Sub

    <Fact>
    Public Sub With_Join_the_straights_on_either_side_of_a_bend_are_unfolded_too()
        ' A and C are not lettered one after the other (B is the bend), so each is a run of its own.
        Dim db = BentRoute()
        Run(1, join:=1)
        Dim lengths = All(Of Line)(db).Select(Function(l) Math.Round(l.Length, 2)).ToList()
        Assert.Contains(800.0, lengths)
        Assert.Contains(600.0, lengths)
    End Sub

    <Fact>
    Public Sub A_circle_path_is_cut_into_the_set_number_of_pieces()
        Dim n = CInt(Page18.@CIRsegmentation)
        Dim db = Drawing(New Circle(Point3d.Origin, Vector3d.ZAxis, 500), 460, 60, 500, 60, 500, 0, 460, 58, 498, 58, 498, 0)
        Run(1)
        Assert.Contains("当前材料下料" & n & "份", All(Of MText)(db).Select(Function(t) t.Contents))
        Assert.Contains(Measured(db), Function(m) Math.Abs(m - 2 * Math.PI * 500 / n) < 0.01)
    End Sub

    <Fact>
    Public Sub A_band_along_the_path_is_framed_around_its_strip()
        ' A band standing on the path: its one segment develops to a strip, in a bend and in a ring.
        Dim bent = Drawing(BentPath(), 40, 60, 0, 60, 40, 58, 0, 58)
        Run(1)
        AssertFramed(bent)
        Dim ring = Drawing(New Circle(Point3d.Origin, Vector3d.ZAxis, 500), 500, 60, 500, 0, 498, 60, 498, 0)
        Run(1)
        AssertFramed(ring)
    End Sub

    ''' <summary>The sheet's frame, its last closed outline, lies 100 to a few hundred outside its strip, the first.</summary>
    Private Shared Sub AssertFramed(db As Database)
        Dim strip = All(Of Polyline)(db).First(Function(p) p.Closed).GeometricExtents
        Dim frame = All(Of Polyline)(db).Last(Function(p) p.Closed).GeometricExtents
        Assert.InRange(strip.MinPoint.X - frame.MinPoint.X, 100, 1000)
        Assert.InRange(frame.MaxPoint.Y - strip.MaxPoint.Y, 100, 1000)
    End Sub

    <Fact>
    Public Sub Inward_slanted_corners_are_joined_across_the_sheet_and_jmk3_develops_them_as_jmk1()
        ' A face turning left, left, right, right by 53 and 37 degrees, its partner 2 inside.
        Dim section = {-40.0, 60, 0, 60, 30, 100, 30, 140, 60, 180, 100, 180,
                       -40, 62, -1, 62, 28, 100.666667, 28, 140.666667, 59, 182, 100, 182}
        Dim db1 = Drawing(BentPath(), section)
        Run(1, tal:=1)
        ' Each red joint line of the welding sketch runs from the face to its partner there.
        Dim face = All(Of Polyline)(db1).Last(Function(p) p.ColorIndex = 1)
        Dim partner = All(Of Polyline)(db1).Last(Function(p) p.ColorIndex = 7 AndAlso Not p.Closed)
        Dim onFace = Function(pt As Point3d) face.GetClosestPointTo(pt, False).DistanceTo(pt) < 0.01
        Dim onPartner = Function(pt As Point3d) partner.GetClosestPointTo(pt, False).DistanceTo(pt) < 0.01
        Dim joints = All(Of Line)(db1).Where(Function(l) l.ColorIndex = 1).ToList()
        Assert.NotEmpty(joints)
        Assert.All(joints, Sub(l) Assert.True(onFace(l.StartPoint) AndAlso onPartner(l.EndPoint) OrElse onFace(l.EndPoint) AndAlso onPartner(l.StartPoint)))
        ' No corner is square, so jmk3 (kept by an edge hint line) trims the pieces as jmk1 does.
        Dim hint As New Line(New Point3d(-500, -500, 0), New Point3d(-400, -500, 0)) With {.ColorIndex = 1}
        Dim db3 = Drawing({BentPath(), hint}, section)
        Run(3, tal:=1)
        Assert.Equal(Measured(db1), Measured(db3))
    End Sub

    <Fact>
    Public Sub A_selection_without_a_path_draws_nothing()
        ' A green line is no path (only a polyline or a circle is).
        Dim db = Drawing(New Line(New Point3d(0, 60, 0), New Point3d(1000, 60, 0)), 40, 60, 0, 60, 0, 0, 40, 58, 2, 58, 2, 0)
        Assert.Contains("未识别到路径", Said(Sub() Run(1)))
        Assert.Equal(3, All(Of Entity)(db).Count)
    End Sub

    <Fact>
    Public Sub A_failure_while_laying_out_is_reported()
        ' A section on the path's opening bend: no straight there to offset the path from.
        Dim path = Poly(False, 0, 60, 200, 260, 200, 860)
        path.SetBulgeAt(0, Math.Tan(Math.PI / 8))
        Drawing(path, 40, 60, 0, 60, 0, 0, 40, 58, 2, 58, 2, 0)
        Assert.Contains("发生错误", Said(Sub() Run(1)))
    End Sub
End Class
