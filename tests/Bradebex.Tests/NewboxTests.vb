Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports bradebex

''' <summary>JMN, run behind the key check from Newbox.BoxstartRun.</summary>
Public Class NewboxTests
    ''' <summary>Two cross-sections of a tray with lips, 1 thick: across (200 wide) and along (100 long), crossing at their bases.
    ''' Each is a red outer face and its back face; a groove line in the first groove colour (Page6/Deepen/@Deepen1, 1) marks the lip bend at 200,30.</summary>
    Private Shared Function Sections(db As Database, Optional grooveColor As Short = 1) As String
        Dim outer1 = Poly(False, 10, 30, 0, 30, 0, 0, 200, 0, 200, 30, 190, 30)
        Dim back1 = Poly(False, 10, 29, 1, 29, 1, 1, 199, 1, 199, 29, 190, 29)
        Dim outer2 = Poly(False, 130, -50, 100, -50, 100, 50, 130, 50)
        Dim back2 = Poly(False, 130, -49, 101, -49, 101, 49, 130, 49)
        outer1.ColorIndex = 1
        outer2.ColorIndex = 1
        Dim groove As New Line(New Point3d(200, 30, 0), New Point3d(199, 29, 0))
        groove.ColorIndex = grooveColor
        Return Add(db, outer1, back1, outer2, back2, groove)
    End Function

    <Fact>
    Public Sub A_selection_without_two_sections_is_refused_and_nothing_is_drawn()
        Dim db = NewDrawing()
        Dim outer = Poly(False, 0, 30, 0, 0, 200, 0, 200, 30)
        outer.ColorIndex = 1
        Autodesk.AutoCAD.StandIn.Host.Feed(Add(db, outer, Poly(False, 1, 30, 1, 1, 199, 1, 199, 30)), "500,0")
        Assert.Contains("请选择合适的截面", Said(Sub() WithSettings(Defaults(<Page26/>), AddressOf New Newbox().BoxstartRun)))
        Assert.Equal(2, All(Of Entity)(db).Count)
    End Sub

    <Fact>
    Public Sub JMN_draws_the_flat_pattern_with_groove_lines()
        Dim db = NewDrawing()
        Autodesk.AutoCAD.StandIn.Host.Feed(Sections(db), "500,0")
        Dim nb As New Newbox
        WithSettings(Defaults(<Page26 Slot="0" Slotvalue="0" JTSlot="0" Aid_H="0" Aid_V="0" ErrMG="0" PCLP="0"/>), AddressOf nb.BoxstartRun)
        Dim lines = All(Of Line)(db).Where(Function(l) l.StartPoint.X >= 300).ToList()
        Dim vertical = Function(x As Double) lines.Single(Function(l) Math.Abs(l.StartPoint.X - x) < 0.001 AndAlso Math.Abs(l.EndPoint.X - x) < 0.001 AndAlso l.Length = 100)
        ' the base, 200 x 100 about the picked point, bent up on all four edges
        Assert.Equal(4, lines.Where(Function(l) l.Layer = nb.SM.layerName2 AndAlso {l.StartPoint, l.EndPoint}.All(Function(p) Math.Abs(p.X - 500) <= 100 AndAlso Math.Abs(p.Y) <= 50)).Count)
        ' across: 30 up to a plain lip bend, 10 more to the cut edge; the grooved lip bend on the groove layer
        Assert.Equal(nb.SM.layerName2, vertical(371.5).Layer)
        Assert.Equal(nb.SM.layerName1, vertical(362).Layer)
        Dim grooved = vertical(628.6)
        Assert.Equal(nb.SM.DPlayerName1, grooved.Layer)
        Assert.Equal(nb.SM.DPColor1, grooved.ColorIndex)
        ' along: one fold of 30 each way, cut
        Assert.Equal(nb.SM.layerName1, lines.Single(Function(l) l.StartPoint.Y = 79 AndAlso l.EndPoint.Y = 79).Layer)
        Assert.Equal(nb.SM.layerName1, lines.Single(Function(l) l.StartPoint.Y = -79 AndAlso l.EndPoint.Y = -79).Layer)
        Assert.Equal(8, All(Of RotatedDimension)(db).Count)
    End Sub

    <Fact>
    Public Sub JMN_draws_a_groove_of_the_second_kind_on_its_own_DP_layer()
        Dim db = NewDrawing()
        Autodesk.AutoCAD.StandIn.Host.Feed(Sections(db, 2), "500,0")
        Dim xml = Defaults(<Page26 Slot="0" Slotvalue="0" JTSlot="0" Aid_H="0" Aid_V="0" ErrMG="0" PCLP="0"/>)
        xml.<Page6>.<Deepen>.@Layer1 = ""
        WithSettings(xml, AddressOf New Newbox().BoxstartRun)
        Assert.Contains("加深刀2", All(Of Line)(db).Select(Function(l) l.Layer))
    End Sub

    ''' <summary>The tray of Sections with its four base corners rounded (outer radius 10, back radius 9), so each side begins with an arc.</summary>
    Private Shared Function RoundedSections(db As Database) As String
        Dim b = Math.Tan(Math.PI / 8)
        Dim outer1 = Poly(False, 10, 30, 0, 30, 0, 10, 10, 0, 190, 0, 200, 10, 200, 30, 190, 30)
        Dim back1 = Poly(False, 10, 29, 1, 29, 1, 10, 10, 1, 190, 1, 199, 10, 199, 29, 190, 29)
        Dim outer2 = Poly(False, 130, -50, 110, -50, 100, -40, 100, 40, 110, 50, 130, 50)
        Dim back2 = Poly(False, 130, -49, 110, -49, 101, -40, 101, 40, 110, 49, 130, 49)
        For Each p In {outer1, back1}
            p.SetBulgeAt(2, b)
            p.SetBulgeAt(4, b)
        Next
        For Each p In {outer2, back2}
            p.SetBulgeAt(1, -b)
            p.SetBulgeAt(3, -b)
        Next
        outer1.ColorIndex = 1
        outer2.ColorIndex = 1
        Return Add(db, outer1, back1, outer2, back2)
    End Function

    <Fact>
    Public Sub Rounded_corners_with_PCLP_draw_the_pattern_without_stray_lines()
        Dim db = NewDrawing()
        Autodesk.AutoCAD.StandIn.Host.Feed(RoundedSections(db), "500,0")
        WithSettings(Defaults(<Page26 Slot="0" Slotvalue="0" JTSlot="0" Aid_H="0" Aid_V="0" ErrMG="0" PCLP="1"/>), AddressOf New Newbox().BoxstartRun)
        Dim lines = All(Of Line)(db)
        Assert.NotEmpty(lines)
        Assert.All(lines, Sub(l) Assert.True(l.StartPoint.X > 300 AndAlso l.EndPoint.X > 300))
    End Sub

    ''' <summary>An L section across (base 0 to 200, a stepped wall at its right end) and a section along with stepped walls,
    ''' mirrored about x = 100 when m is -1, x and y swapped when swap is set; hemmed: a tray instead, its four walls stepped
    ''' out 10 at 15 high and turned back down to 5 high.</summary>
    Private Shared Function SteppedSections(db As Database, m As Integer, swap As Boolean, Optional hemmed As Boolean = False) As String
        Dim p = Function(xy As Double()) As Polyline
                    For k = 0 To xy.Length - 1 Step 2
                        xy(k) = 100 + m * (xy(k) - 100)
                        If swap Then Dim t = xy(k) : xy(k) = xy(k + 1) : xy(k + 1) = t
                    Next
                    Return Poly(False, xy)
                End Function
        Dim outer1 = p(If(hemmed, {-10.0, 5, -10, 15, 0, 15, 0, 0, 200, 0, 200, 15, 210, 15, 210, 5}, {0.0, 0, 200, 0, 200, 15, 210, 15, 210, 30}))
        Dim outer2 = p(If(hemmed, {105.0, -60, 115, -60, 115, -50, 100, -50, 100, 50, 115, 50, 115, 60, 105, 60}, {130.0, -60, 115, -60, 115, -50, 100, -50, 100, 50, 115, 50, 115, 60, 130, 60}))
        outer1.ColorIndex = 1
        outer2.ColorIndex = 1
        Return Add(db, outer1, p(If(hemmed, {-11.0, 5, -11, 16, 1, 16, 1, 1, 199, 1, 199, 16, 211, 16, 211, 5}, {0.0, 1, 199, 1, 199, 16, 209, 16, 209, 30})), outer2,
                   p(If(hemmed, {105.0, -61, 116, -61, 116, -49, 101, -49, 101, 49, 116, 49, 116, 61, 105, 61}, {130.0, -59, 116, -59, 116, -49, 101, -49, 101, 49, 116, 49, 116, 59, 130, 59})))
    End Function

    ''' <summary>JMN's lines under PCLP (layer and ends), mirrored back when the sections were; hemmed: the tray, with Aid_H and Aid_V instead.</summary>
    Private Shared Function SteppedPattern(m As Integer, swap As Boolean, Optional hemmed As Boolean = False) As List(Of String)
        Dim db = NewDrawing()
        Autodesk.AutoCAD.StandIn.Host.Feed(SteppedSections(db, m, swap, hemmed), "500,0")
        Dim aid = If(hemmed, "1", "0")
        WithSettings(Defaults(<Page26 Slot="0" Slotvalue="0" JTSlot="0" Aid_H=<%= aid %> Aid_V=<%= aid %> ErrMG="0" PCLP=<%= If(hemmed, "0", "1") %>/>), AddressOf New Newbox().BoxstartRun)
        Dim pt = Function(q As Point3d) If(m = 1, q, If(swap, New Point3d(q.X, -q.Y, 0), New Point3d(1000 - q.X, q.Y, 0)))
        Dim res As New List(Of String)
        For Each l In All(Of Line)(db)
            Dim ends = {pt(l.StartPoint), pt(l.EndPoint)}.Select(Function(q) $"{Math.Round(q.X, 3)},{Math.Round(q.Y, 3)}").OrderBy(Function(e) e, StringComparer.Ordinal)
            res.Add(l.Layer & " " & String.Join(" ", ends))
        Next
        res.Sort(StringComparer.Ordinal)
        Return res
    End Function

    <Fact>
    Public Sub Mirrored_sections_give_mirrored_patterns_under_PCLP()
        Assert.Equal(SteppedPattern(1, False), SteppedPattern(-1, False))
        Assert.Equal(SteppedPattern(1, True), SteppedPattern(-1, True))
    End Sub

    <Fact>
    Public Sub Mirrored_hemmed_sections_give_mirrored_patterns_under_Aid_H_and_Aid_V()
        ' the bend lines beside the turned-back hems of the up and lower flaps reach the outline at both ends
        Assert.Equal(SteppedPattern(1, False, True), SteppedPattern(-1, False, True))
        ' and of the left and right flaps
        Assert.Equal(SteppedPattern(1, True, True), SteppedPattern(-1, True, True))
    End Sub
End Class
