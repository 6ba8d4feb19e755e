Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports CalbeTor

<Collection("setting.xml")>
Public Class BuckleTests
    <Fact>
    Public Sub A_stored_buckle_is_drawn_back_by_HDFZC1_behind_the_key()
        Dim b As New Buckle1
        Dim shape As New List(Of List(Of Tuple(Of Point2d, Double))) From {
            New List(Of Tuple(Of Point2d, Double)) From {Tuple.Create(New Point2d(0, 0), 0.5), Tuple.Create(New Point2d(10, 0), 0.0), Tuple.Create(New Point2d(10, 5), 0.0)}}
        b.WritePolylinesData(shape, Path.Combine(Dir, "Buckle", "Buckle1", "Buckle1.HDs"))
        b.WritePolylinesData(shape, Path.Combine(Dir, "Buckle", "Buckle1", "Buckle1_Mirrored.HDs"))
        Dim db = NewDrawing("100,200")
        b.BucklepreviewDraw()
        Dim drawn = All(Of Polyline)(db)
        Assert.Equal(2, drawn.Count)
        Assert.Equal({New Point2d(100, 200), New Point2d(110, 200), New Point2d(110, 205)}, Enumerable.Range(0, 3).Select(Function(i) drawn(0).GetPoint2dAt(i)).ToArray())
        Assert.Equal(0.5, drawn(0).GetBulgeAt(0))
        Assert.Equal(New Point2d(150, 200), drawn(1).GetPoint2dAt(0))
    End Sub
End Class
