Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports CalbeTor

''' <summary>
''' Each test draws the outlines, feeds their handles as the selection, runs a Save command and
''' reads back the file it wrote under Dir.
''' </summary>
Public Class ProfileTests
    ''' <summary>Two open outlines (A has the smaller X) and the entities given: depth lines joining vertex i to vertex i, a wire hole.</summary>
    Private Function DrawProfile(ParamArray more As Entity()) As String
        ' A runs (0,0), (100,0), (100,50) and B runs (10,10), (90,10), (90,50). The returned text
        ' is the space-joined handles, ready to feed as a selection.
        Return Add(NewDrawing(), New Entity() {Poly(False, 0, 0, 100, 0, 100, 50), Poly(False, 10, 10, 90, 10, 90, 50)}.Concat(more).ToArray())
    End Function

    Private Function Colored(a As Point3d, b As Point3d, color As Integer) As Line
        Return New Line(a, b) With {.ColorIndex = color}
    End Function

    Private Function Decrypted(path As String) As String
        Dim hex = IO.File.ReadAllText(path)
        ' The file is hex text, two characters per byte. Integer division drops a trailing odd
        ' character before the bytes are read as UTF-8 and decrypted.
        Dim bytes = Enumerable.Range(0, hex.Length \ 2).Select(Function(i) Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray()
        Return HDkey.DecryptString(Text.Encoding.UTF8.GetString(bytes))
    End Function

    <Fact>
    Public Sub SQW_behind_the_key_writes_the_outline_that_the_preview_reads_back()
        Host.Feed(DrawProfile())
        Call New Save().upperProfile()
        Dim file = Path.Combine(Dir, "upper", "Public", "upper.HDs")
        Using c As New HDControl(file)
            ' HDControl keeps the parsed outline in a private field, read here by reflection.
            Dim pts = CType(GetType(HDControl).GetField("points", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(c), List(Of PointF))
            ' The outline with the smaller X, turned so that it runs against the other one.
            Assert.Equal({New PointF(100, 50), New PointF(100, 0), New PointF(0, 0)}, pts.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SQS_matches_a_depth_line_by_its_color_and_an_unknown_color_gives_no_depth()
        WithSettingFile(Sub()
                            Dim s As New Setting
                            ' Value2 gets -0.3 so that a matched depth line shows a value distinct
                            ' from the -0.1 that REHDSET writes.
                            s.save("/Setting/Page6/Deepen/@Value2", "-0.3")
                            ' After the turn, vertex 1 is (100,0)/(90,10) and vertex 2 is (0,0)/(10,10).
                            Host.Feed(DrawProfile(Colored(New Point3d(100, 0, 0), New Point3d(90, 10, 0), 2),
                                                  Colored(New Point3d(10, 10, 0), New Point3d(0, 0, 0), 5),
                                                  Colored(New Point3d(100, 50, 0), New Point3d(90, 10, 0), 2)))
                            ' Only positions 1 and 2 are expected. The third line joins (100,50)
                            ' to (90,10), not to vertex 0's partner (90,50), so it matches no
                            ' vertex.
                            Call New Save().lowerGetPolylinePoints()
                            Dim lines = Decrypted(Path.Combine(Dir, "lower", "Public", "lower.HDs")).Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                            Assert.Equal({"position: 1, value: -0.3", "position: 2, value: 0"}, lines.Where(Function(l) l.StartsWith("position")).ToArray())
                        End Sub)
    End Sub

    <Fact>
    Public Sub SQT_behind_the_key_writes_the_board_outline_and_its_wire_hole()
        WithSettingFile(Sub()
                            ' The circle of radius 4 at (50,30) has the box 46..54 by 26..34. The
                            ' lowest, leftmost corner of the outlines is (0,0), so the expected x
                            ' 46, y 26 and size 8 are that box unshifted.
                            Host.Feed(DrawProfile(New Circle(New Point3d(50, 30, 0), Vector3d.ZAxis, 4)))
                            Call New Save().transverseProfile()
                            Dim lines = Decrypted(Path.Combine(Dir, "transverse", "Public", "transverse.HDs")).Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                            Assert.Equal(3, lines.Count(Function(l) l.StartsWith("X: ")))
                            ' The hole is placed from the lowest, leftmost corner of the two outlines.
                            Assert.Equal({"shape: 0, x: 46, y: 26, w: 8, h: 8"}, lines.Where(Function(l) l.StartsWith("shape")).ToArray())
                        End Sub)
    End Sub

    <Fact>
    Public Sub SQS_with_one_outline_says_so_and_writes_nothing()
        Dim file = Path.Combine(Dir, "lower", "Public", "lower.HDs")
        ' The shipped bytes are kept so that the file can be shown untouched after the refused
        ' save.
        Dim shipped = IO.File.ReadAllBytes(file)
        Host.Feed(Add(NewDrawing(), Poly(False, 0, 0, 100, 0, 100, 50)))
        ' A single outline must make the command print an error instead of writing.
        Assert.Contains("Error: ", Said(Sub() Call New Save().lowerGetPolylinePoints()))
        Assert.Equal(shipped, IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub A_profile_SQS_writes_where_the_decimal_separator_is_a_comma_reads_back_with_its_fractions()
        Dim file = Path.Combine(Dir, "lower", "Public", "lower.HDs")
        KeepFile(file, Sub()
                           ' A's last X, 100.5, carries a fraction that a separator mix-up would
                           ' lose or scale.
                           Host.Feed(Add(NewDrawing(), Poly(False, 0, 0, 100.5, 0, 100.5, 50), Poly(False, 10, 10, 90, 10, 90, 50)))
                           WithCommaDecimals(Sub()
                                                 Call New Save().lowerGetPolylinePoints()
                                                 Using f As New Form2
                                                     ' Both the write and the read run under de-DE, so
                                                     ' the value must make the round trip intact.
                                                     Assert.Equal(100.5, CDbl(f.G_lower()))
                                                 End Using
                                             End Sub)
                       End Sub)
    End Sub
End Class
