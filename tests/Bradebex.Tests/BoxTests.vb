Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports bradebex

''' <summary>HDbox, run behind the key check from Box.startRun.</summary>
Public Class BoxTests
    ''' <summary>Draws Page19's tray (300 x 200, CC 1, the corner radius and fold depths given) at 0,0 and returns the box.</summary>
    Private Shared Function Tray(db As Database, r As String, ParamArray depths As String()) As Box
        Dim box As New Box
        WithSettings(Defaults(<Page19 EX="0" R=<%= r %> Length="300" Width="200" Value1=<%= depths(0) %> Value2=<%= depths(1) %>
                                  Value3=<%= depths(2) %> Value4=<%= depths(3) %> Type="0" Thickness="1" CC="1"/>), AddressOf box.startRun)
        Return box
    End Function

    ''' <summary>The line between the two points (either way round), or Nothing.</summary>
    Private Shared Function LineAt(lines As List(Of Line), x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Line
        Dim a As New Point3d(x1, y1, 0), b As New Point3d(x2, y2, 0)
        Return lines.FirstOrDefault(Function(l) (l.StartPoint.DistanceTo(a) < 0.001 AndAlso l.EndPoint.DistanceTo(b) < 0.001) OrElse
                                                (l.StartPoint.DistanceTo(b) < 0.001 AndAlso l.EndPoint.DistanceTo(a) < 0.001))
    End Function

    <Fact>
    Public Sub HDbox_draws_the_tray_with_its_flanges_folds_and_corner_reliefs_at_the_Page19_sizes()
        Dim db = NewDrawing("0,0")
        Dim box = Tray(db, "0", "30", "20", "0", "0")
        Dim lines = All(Of Line)(db)
        Dim cut = box.Sheet_Metal.layerName1, bend = box.Sheet_Metal.layerName2
        Assert.Equal(28, lines.Count)
        ' the base inset by CC: bend lines 298 x 198
        Assert.Equal(bend, LineAt(lines, -149, 99, -149, -99).Layer)
        Assert.Equal(bend, LineAt(lines, -149, 99, 149, 99).Layer)
        ' first fold 30 - 2*CC out, a bend since a second follows; the second 20 - CC out, cut, 45° in at both ends
        Assert.Equal(bend, LineAt(lines, -177, 99, -177, -99).Layer)
        Assert.Equal(cut, LineAt(lines, -196, 80, -196, -80).Layer)
        Assert.Equal(cut, LineAt(lines, 196, 80, 196, -80).Layer)
        Assert.Equal(cut, LineAt(lines, -177, 99, -196, 80).Layer)
        Assert.Equal(bend, LineAt(lines, -149, 127, 149, 127).Layer)
        Assert.Equal(cut, LineAt(lines, -130, -146, 130, -146).Layer)
        ' the corner relief: the side and end flanges part at the base corner
        Assert.Equal(cut, LineAt(lines, -149, 99, -177, 99).Layer)
        Assert.Equal(cut, LineAt(lines, -149, 99, -149, 127).Layer)
    End Sub

    <Fact>
    Public Sub Folds_end_at_the_first_zero_depth_and_rounded_corners_are_cut_lines()
        Dim db = NewDrawing("0,0")
        Dim box = Tray(db, "10", "30", "5", "0", "15")
        Dim lines = All(Of Line)(db)
        Dim cut = box.Sheet_Metal.layerName1, bend = box.Sheet_Metal.layerName2
        Assert.Equal(bend, LineAt(lines, -177, 90, -177, -90).Layer)
        Assert.Equal(cut, LineAt(lines, -181, 90, -181, -90).Layer)
        ' the base, the first fold and the second one's cut edge; value4 after the zero gives no line
        Assert.Equal({-181.0, -177.0, -149.0}, lines.Where(Function(l) l.StartPoint.X < 0 AndAlso l.StartPoint.X = l.EndPoint.X AndAlso l.Length = 180).Select(Function(l) Math.Round(l.StartPoint.X, 6)).OrderBy(Function(x) x))
        Dim corner = All(Of Arc)(db).Single(Function(a) a.Center.DistanceTo(New Point3d(-140, 90, 0)) < 0.001)
        Assert.Equal(10, corner.Radius, 6)
        Assert.Equal(cut, corner.Layer)
        Assert.Equal(box.Sheet_Metal.acColor_JG, corner.ColorIndex)
    End Sub

    <Fact>
    Public Sub The_size_table_draws_a_tray_per_row_until_a_row_with_text()
        Dim db = NewDrawing("0,0")
        WithSettings(Defaults(<Page19 EX="1" Path=<%= Path.Combine(Dir, "boxes.xlsx") %>/>), AddressOf New Box().startRun)
        Dim labels = All(Of MText)(db).OrderBy(Function(t) t.Location.X).ToList()
        Assert.Equal({"A1", "A2"}, labels.Select(Function(t) t.Contents))
        Assert.Equal(New Point3d(600, 0, 0), labels(1).Location)   ' the next tray two of the first one's lengths on
        Dim lines = All(Of Line)(db)
        Assert.NotNull(LineAt(lines, -196, 80, -196, -80))          ' row A1: 300 x 200, folds 30 and 20
        Assert.NotNull(LineAt(lines, 362, 124, 362, -124))          ' row A2: 400 x 250 about 600,0, one fold of 40
    End Sub
End Class
