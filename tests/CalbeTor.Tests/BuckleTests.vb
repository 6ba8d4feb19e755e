Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports CalbeTor

''' <summary>
''' Checks that buckle outlines written to .HDs files are read back and drawn by Buckle1 and Buckle2
''' at the picked point, each with a second copy. Every test wraps its work in KeepBuckles so that
''' the shared files under Dir\Buckle are restored afterwards. The tests cover three paths: a shape
''' written directly and then previewed, a shape stored from a selected polyline and then previewed,
''' and both stores read back under comma decimals.
''' </summary>
Public Class BuckleTests
    ''' <summary>Runs body, then puts the buckle files (named in folder Buckle\&lt;folder&gt;) back as they were found.</summary>
    Private Shared Sub KeepBuckles(folder As String, names As String(), body As Action)
        ' Each call keeps one file and recurses on the rest, so body runs innermost with every
        ' named file guarded. For example, {"a","b"} becomes KeepFile(a, KeepFile(b, body)).
        If names.Length = 0 Then body() Else KeepFile(Path.Combine(Dir, "Buckle", folder, names(0) & ".HDs"), Sub() KeepBuckles(folder, names.Skip(1).ToArray(), body))
    End Sub

    <Fact>
    Public Sub A_stored_buckle_is_drawn_back_by_HDFZC1_behind_the_key()
        KeepBuckles("Buckle1", {"Buckle1", "Buckle1_Mirrored"},
            Sub()
                Dim b As New Buckle1
                Dim shape As New List(Of List(Of Tuple(Of Point2d, Double))) From {
                    New List(Of Tuple(Of Point2d, Double)) From {Tuple.Create(New Point2d(0, 0), 0.5), Tuple.Create(New Point2d(10, 0), 0.0), Tuple.Create(New Point2d(10, 5), 0.0)}}
                ' The plain and mirrored files get the same shape, so the two drawn polylines come
                ' from identical data.
                b.WritePolylinesData(shape, Path.Combine(Dir, "Buckle", "Buckle1", "Buckle1.HDs"))
                b.WritePolylinesData(shape, Path.Combine(Dir, "Buckle", "Buckle1", "Buckle1_Mirrored.HDs"))
                Dim db = NewDrawing("100,200")
                b.BucklepreviewDraw()
                Dim drawn = All(Of Polyline)(db)
                Assert.Equal(2, drawn.Count)
                ' The stored vertices are offset by the pick 100,200. For example, 10,5 is drawn
                ' at 110,205.
                Assert.Equal({New Point2d(100, 200), New Point2d(110, 200), New Point2d(110, 205)}, Enumerable.Range(0, 3).Select(Function(i) drawn(0).GetPoint2dAt(i)).ToArray())
                Assert.Equal(0.5, drawn(0).GetBulgeAt(0))
                ' The mirrored copy starts 50 to the right of the pick.
                Assert.Equal(New Point2d(150, 200), drawn(1).GetPoint2dAt(0))
            End Sub)
    End Sub

    ''' <summary>
    ''' Buckle2's store behind its key check (each file by the write behind the check), from a buckle drawn
    ''' right to left, then HDFZC2: the store turns it to start at its left end, HDFZC2 puts that end on the
    ''' pick and the copy mirrored in X 50 to the right.
    ''' </summary>
    <Fact>
    Public Sub A_buckle_stored_by_Buckle2_is_drawn_back_by_HDFZC2()
        KeepBuckles("Buckle2", {"Buckle2", "Buckle2_Mirrored", "LOWER_Buckle2", "LOWER_Buckle2_Mirrored"},
            Sub()
                Dim db = NewDrawing()
                ' The outline runs right to left, 10,5 to 10,0 to 0,0, and its arc lies on the
                ' last segment, from 10,0 to 0,0.
                Dim byUser = Poly(False, 10, 5, 10, 0, 0, 0)
                byUser.SetBulgeAt(1, 0.5)
                Host.Feed(Add(db, byUser), "")
                Host.WatchMessageBoxes()
                Dim b As New Buckle2
                ' Once the store turns the outline to start at its left end, the arc becomes
                ' segment 0. Walking the arc the other way flips the sign of its bulge, so 0.5 is
                ' expected to come back as -0.5.
                b.StoreBuckle()
                Dim placed = NewDrawing("100,200")
                b.Bucklepreview()
                Dim drawn = All(Of Polyline)(placed)
                Assert.Equal(2, drawn.Count)
                Assert.Equal({New Point2d(100, 200), New Point2d(110, 200), New Point2d(110, 205)}, Enumerable.Range(0, 3).Select(Function(i) drawn(0).GetPoint2dAt(i)).ToArray())
                Assert.Equal(-0.5, drawn(0).GetBulgeAt(0))
                Assert.Equal({New Point2d(150, 200), New Point2d(150, 195), New Point2d(160, 195)}, Enumerable.Range(0, 3).Select(Function(i) drawn(1).GetPoint2dAt(i)).ToArray())
            End Sub)
    End Sub

    ''' <summary>Where the decimal separator is a comma, both stores still read back their fractions.</summary>
    <Fact>
    Public Sub Buckles_with_fractions_are_drawn_back_where_the_decimal_separator_is_a_comma()
        WithCommaDecimals(Sub()
                              ' Only the two Buckle2 files written below are kept here.
                              KeepBuckles("Buckle1", {"Buckle1", "Buckle1_Mirrored"}, Sub() KeepBuckles("Buckle2", {"Buckle2", "Buckle2_Mirrored"},
                                  Sub()
                                      Dim shape As New List(Of List(Of Tuple(Of Point2d, Double))) From {
                                          New List(Of Tuple(Of Point2d, Double)) From {Tuple.Create(New Point2d(0, 0), 0.25), Tuple.Create(New Point2d(10.5, 0), 0.0), Tuple.Create(New Point2d(10.5, 2.5), 0.0)}}
                                      Dim b1 As New Buckle1, b2 As New Buckle2
                                      For Each name In {"Buckle1", "Buckle1_Mirrored"}
                                          b1.WritePolylinesData(shape, Path.Combine(Dir, "Buckle", "Buckle1", name & ".HDs"))
                                          ' Replace maps Buckle1 to Buckle2 and Buckle1_Mirrored
                                          ' to Buckle2_Mirrored.
                                          b2.WritePolylinesData(shape, Path.Combine(Dir, "Buckle", "Buckle2", name.Replace("1", "2") & ".HDs"))
                                      Next
                                      ' There are two picks, one for each preview call.
                                      Dim db = NewDrawing("100,200", "100,200")
                                      b1.BucklepreviewDraw()
                                      b2.Bucklepreview()
                                      Dim drawn = All(Of Polyline)(db)
                                      ' All four polylines, two from each store, must keep the
                                      ' 0.25 bulge intact instead of losing its fraction when
                                      ' parsed.
                                      Assert.Equal({0.25, 0.25, 0.25, 0.25}, drawn.Select(Function(p) p.GetBulgeAt(0)))
                                      ' The span from the first to the third vertex, 10.5 by 2.5,
                                      ' shows that fractional coordinates also survive the
                                      ' read-back.
                                      Assert.All(drawn, Sub(p) Assert.Equal(New Vector2d(10.5, 2.5), p.GetPoint2dAt(2) - p.GetPoint2dAt(0)))
                                  End Sub))
                          End Sub)
    End Sub
End Class
