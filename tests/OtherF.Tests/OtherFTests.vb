Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports OtherF

''' <summary>The typed commands of OtherF.dll, run through the host as a user types them.</summary>
Public Class OtherFTests
    Public Sub New()
        ' xUnit builds a new instance for every test, so the commands of the assembly holding
        ' MyHBN are registered with the host before each test runs its typed command.
        Host.Register(GetType(MyHBN).Assembly)
    End Sub

    Private Shared Function Ln(x1 As Double, y1 As Double, x2 As Double, y2 As Double, colour As Integer) As Line
        ' The colour is an ACI index. The tests use 1 red, 3 green, 5 blue and 7 white, and the
        ' commands treat lines differently by these colours.
        Return New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0)) With {.ColorIndex = colour}
    End Function

    ''' <summary>Runs a command and returns what it printed.</summary>
    Private Shared Function Run(command As String) As String
        Return Said(Sub() Host.Execute(command))
    End Function

    <Fact>
    Public Sub HAD201_chains_the_gaps_with_the_allowance()
        Dim db = NewDrawing()
        ' Three vertical lines at x 100, 350 and 500 give a 250 gap between the two reds and a 150
        ' gap from the red to the green.
        Dim sel = Add(db, Ln(100, 0, 100, 200, 1), Ln(350, 0, 350, 200, 1), Ln(500, 0, 500, 200, 3))
        ' Queued answers are taken in order by the command's prompts: the text 3, the selection,
        ' then the point 0,0 where the first drawn line starts.
        Host.Feed("3", sel, "0,0")
        Run("HAD201")
        ' Skip(3) drops the three input lines, leaving only what HAD201 added, in drawing order.
        Dim drawn = All(Of Line)(db).Skip(3).Select(Function(l) (l.StartPoint, l.EndPoint)).ToList()
        ' red-red: 250 + 2*3 to the right; then the red right-hand line turns it down by 150 (green: no allowance)
        Assert.Equal({(New Point3d(0, 0, 0), New Point3d(256, 0, 0)), (New Point3d(256, 0, 0), New Point3d(256, -150, 0))}, drawn)
    End Sub

    <Fact>
    Public Sub HAD304_gives_green_the_allowance_HAD201_does_not_and_no_pair_inherits_one()
        ' Gaps: red to green 250, green to blue 150, blue to blue 100.
        Dim sel = Add(NewDrawing(), Ln(100, 0, 100, 9, 1), Ln(350, 0, 350, 9, 3), Ln(500, 0, 500, 9, 5), Ln(600, 0, 600, 9, 5))
        Host.Feed("3", sel, "0,0")
        Dim out201 = Run("HAD201")
        Host.Feed("3", sel, "0,0")
        Dim out304 = Run("HAD304")
        ' HAD201 prints the red-green and green-blue gaps unchanged.
        Assert.Contains("距离 1: 250,", out201)
        Assert.Contains("距离 2: 150,", out201)
        ' HAD304 adds 3 to each gap that touches the green line: 250 + 3 = 253 and 150 + 3 = 153.
        Assert.Contains("距离 1: 253,", out304)
        Assert.Contains("距离 2: 153,", out304)
        Assert.Contains("距离 3: 100,", out304)   ' blue-blue after a pair with allowance
    End Sub

    <Fact>
    Public Sub A_white_right_hand_line_goes_straight_on_in_HAD201_and_HAD304()
        For Each name In {"HAD201", "HAD304"}
            Dim db = NewDrawing()
            ' Red, white, red at x 100, 350 and 500 give gaps of 250 and 150.
            Dim sel = Add(db, Ln(100, 0, 100, 9, 1), Ln(350, 0, 350, 9, 7), Ln(500, 0, 500, 9, 1))
            Host.Feed("3", sel, "0,0")
            Run(name)
            Dim drawn = All(Of Line)(db).Skip(3).Select(Function(l) (l.StartPoint, l.EndPoint)).ToList()
            ' Both segments stay on y 0. Each gap gains 3: the first ends at 253, and the second
            ' ends at 253 + 153 = 406.
            Assert.Equal({(New Point3d(0, 0, 0), New Point3d(253, 0, 0)), (New Point3d(253, 0, 0), New Point3d(406, 0, 0))}, drawn)
        Next
    End Sub

    <Fact>
    Public Sub A_cancelled_prompt_changes_nothing()
        Dim db = NewDrawing()
        Dim sel = Add(db, Ln(100, 0, 100, 9, 1), Ln(350, 0, 350, 9, 1))
        ' The empty last answer cancels the point prompt after the selection.
        Host.Feed("3", sel, "")
        Run("HAD201")
        ' An empty answer cancels HDEX's first prompt.
        Host.Feed("")
        Run("HDEX")
        ' HDCI gets two points, and then its next prompt is cancelled.
        Host.Feed("0,0", "100,70", "")
        Run("HDCI")
        ' Only the two seed lines remain, so none of the three cancelled commands added an entity.
        Assert.Equal(2, All(Of Entity)(db).Count)
    End Sub

    <Fact>
    Public Sub HBN_places_the_dimensions_at_the_dragged_point()
        Dim db = NewDrawing()
        Dim sel = Add(db, Ln(100, 0, 100, 200, 1), Ln(350, 0, 350, 200, 1), Ln(0, 0, 1000, 0, 1), Ln(0, 300, 1000, 300, 1))
        Host.Feed(sel, "400,-100")
        Run("HBN")
        Dim dims = All(Of RotatedDimension)(db)
        ' The horizontal dimension comes first, then the vertical one. Rounding to 6 places makes
        ' the exact comparison stable.
        Assert.Equal({250.0, 300.0}, dims.Select(Function(d) Math.Round(d.Measurement, 6)))
        ' The horizontal dimension's line sits at the dragged y, and the vertical dimension's line
        ' at the dragged x.
        Assert.Equal(-100, dims(0).DimLinePoint.Y, 6)
        Assert.Equal(400, dims(1).DimLinePoint.X, 6)
    End Sub

    <Fact>
    Public Sub TTX_places_the_parameter_text()
        ' The queued 50,50 answers the insertion point prompt.
        Dim db = NewDrawing("50,50")
        Run("TTX")
        Dim t = All(Of MText)(db).Single()
        Assert.Equal(New Point3d(50, 50, 0), t.Location)
        Assert.StartsWith("L=1000", t.Contents)
        Assert.Equal(10, t.TextHeight)
    End Sub

    <Fact>
    Public Sub TTAX_places_the_formatted_text_in_the_current_style()
        Dim db = NewDrawing("60,60")
        Run("TTAX")
        Dim t = All(Of MText)(db).Single()
        Assert.Equal(New Point3d(60, 60, 0), t.Location)
        ' \H4x; is an MText format code that sets the text height to four times the current
        ' height.
        Assert.StartsWith("{\H4x;L=2000", t.Contents)
        ' The text must use the drawing's current text style.
        Assert.Equal(db.Textstyle, t.TextStyleId)
    End Sub

    <Fact>
    Public Sub HDEX_makes_a_numbered_blank_table()
        ' The answers are the row count 3 and the insertion point 100,100.
        Dim db = NewDrawing("3", "100,100")
        Run("HDEX")
        Dim t = All(Of Table)(db).Single()
        ' One header row plus three numbered rows; the last row's first cell holds 3.
        Assert.Equal(4, t.Rows.Count)
        ' The header text keeps its trailing space, and the comparison is exact.
        Assert.Equal("高 ", t.Cells(0, 2).TextString)
        Assert.Equal("3", t.Cells(3, 0).TextString)
        Assert.Equal(New Point3d(100, 100, 0), t.Position)
    End Sub

    <Fact>
    Public Sub GEX_reads_width_and_height_from_the_second_and_third_columns()
        Dim db = NewDrawing()
        ' Row 1 has both a width and a height. Row 2 has a width but no height cell text.
        Dim t As New Table()
        t.SetSize(3, 3)
        t.SetTextString(0, 0, "编号") : t.SetTextString(0, 1, "宽") : t.SetTextString(0, 2, "高")
        t.SetTextString(1, 0, "1") : t.SetTextString(1, 1, "600") : t.SetTextString(1, 2, "720")
        t.SetTextString(2, 0, "2") : t.SetTextString(2, 1, "450.5")
        Host.Feed(Add(db, t))
        Dim printed = Run("GEX")
        Assert.Contains("宽：600高：720", printed)
        ' A single 宽： match shows that the row with no height is not printed.
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(printed, "宽：").Count)
    End Sub

    <Fact>
    Public Sub HDCI_centres_a_grid_of_holes_at_the_asked_spacing()
        ' The answers are two corners 100,70 and 0,0, the radius 5 and the spacing 30.
        Dim db = NewDrawing("100,70", "0,0", "5", "30")
        Run("HDCI")
        Dim centres = All(Of Circle)(db).Select(Function(c) (c.Center.X, c.Center.Y, c.Radius)).ToList()
        ' Along the 100 side, holes at 20, 50 and 80 leave 20 at each end. Along the 70 side,
        ' holes at 20 and 50 leave 20 at each end. The order runs along x within each row.
        Assert.Equal({(20.0, 20.0, 5.0), (50.0, 20.0, 5.0), (80.0, 20.0, 5.0), (20.0, 50.0, 5.0), (50.0, 50.0, 5.0), (80.0, 50.0, 5.0)}, centres)
    End Sub
End Class
