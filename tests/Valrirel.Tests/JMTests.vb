Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports obmelia.PrileNor
Imports valrirel

''' <summary>JM from behind the key check (runJM) and the rules it rests on.</summary>
Public Class JMTests
    ''' <summary>A red face polyline and its partner 1 to its left (inside the bends), as a user draws a section.</summary>
    Private Shared Function Section(ParamArray xy As Double()) As Entity()
        ' Poly builds an open polyline through the x,y pairs in the order given.
        Dim red = Poly(False, xy)
        red.ColorIndex = 1
        ' The first offset curve at distance 1 becomes the partner. That distance is what
        ' GETopenPOLY later reports as the thickness 1.
        Dim white = CType(red.GetOffsetCurves(-1)(0), Polyline)
        white.ColorIndex = 7
        Return {red, white}
    End Function

    Private Shared Function Note(x As Double, y As Double, text As String) As MText
        Return New MText With {.Location = New Point3d(x, y, 0), .Contents = text, .TextHeight = 5}
    End Function

    ''' <summary>Runs JM behind the check with these settings and returns what it wrote.</summary>
    Private Shared Function RunJM(xml As Xml.Linq.XElement) As String
        ' Call is needed because VB cannot start a statement with a New expression.
        Return Said(Sub() WithSettings(xml, Sub() Call New Sheet_Metal().runJM()))
    End Function

    ''' <summary>The dimensions measuring along X (widths) and along Y (heights), rounded.</summary>
    Private Shared Function Dims(db As Database, vertical As Boolean) As List(Of Double)
        ' Rotation is in radians, so a value above 1 means roughly 90 degrees, that is, along Y.
        ' Rounding to 2 places lets whole lists be compared exactly.
        Return All(Of RotatedDimension)(db).Where(Function(d) (Math.Abs(d.Rotation) > 1) = vertical).Select(Function(d) Math.Round(d.Measurement, 2)).ToList()
    End Function

    <Fact>
    Public Sub JM_unfolds_an_L_and_a_U_section_into_two_blanks_along_X()
        ' ALL answers the selection prompt and 0,-500 the placement point.
        Dim db = NewDrawing("ALL", "0,-500")
        ' An L section with legs 100 and 60, then a U section with legs 80, 100 and 80.
        Add(db, Section(0, 100, 0, 0, 60, 0))
        Add(db, Note(30, 50, "L=500 左切=90,90 数量=2"))
        Add(db, Section(200, 80, 200, 0, 300, 0, 300, 80))
        Add(db, Note(250, 50, "L=400 左切=90,90 数量=2"))
        RunJM(Defaults())
        ' Each bend takes thickness - groove allowance (1 - 0.5) from the outer face's length on either side.
        Assert.Equal({99.5, 59.5, 159, 79.5, 99, 79.5, 258}, Dims(db, False))
        ' Each section's L= length becomes its single dimension along Y.
        Assert.Equal({500.0, 400.0}, Dims(db, True))
        ' Only the blank totals exceed 150: 99.5 + 59.5 = 159 and 79.5 + 99 + 79.5 = 258.
        Dim widths = All(Of RotatedDimension)(db).Where(Function(d) d.Rotation = 0 AndAlso d.Measurement > 150).ToList()
        Assert.Equal(New Point3d(0, -500, 0), widths(0).XLine1Point)          ' the longer part at the picked point
        ' The second blank lies to the right of the first, on the same y as the picked point.
        Assert.True(widths(1).XLine1Point.X > 159 AndAlso widths(1).XLine1Point.Y = -500)
        Dim texts = All(Of MText)(db).Select(Function(t) t.Contents).ToList()
        ' 159 × 500 = 79 500 mm², about 0.08 m², and the count 2 gives 0.16. The total 0.36 equals
        ' 0.16 plus 2 × 0.10, the rounded area of 258 × 400.
        Assert.Contains("单件展开面积=0.08 *数量2=0.16平方米", texts)
        Assert.Contains("总展开面积=0.36平方米", texts)
        Assert.Contains("100", texts)                                          ' the bend schematic's labels
        Dim file = Path.Combine(Path.GetTempPath(), "jm005.dwg")
        ' The drawing is saved through the typed SAVEAS command, and the raw file text is then
        ' searched for the =258 label.
        Host.Execute("SAVEAS " & file)
        Assert.Contains("=258", IO.File.ReadAllText(file))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub open_and_open_A_cut_the_far_end_at_the_noted_angles()
        For Each haha In {"0", "1"}
            Dim db = NewDrawing("ALL", "0,-500")
            Add(db, Section(0, 100, 0, 0, 60, 0))
            Add(db, Note(30, 50, "L=500 左切=45,60"))
            Dim xml = Defaults()
            ' The XML literal property sets the Haha attribute on Page13, switching between the
            ' two cutting modes.
            xml.<Page13>.@Haha = haha
            RunJM(xml)
            ' The last 60 (open_A: 59.5, from the bend line) loses w·tan45 at the top and w·tan30 at the bottom.
            Dim w = If(haha = "0", 60, 59.5)
            ' For w 60: 500 - 60 - 60 × tan 30° = 500 - 60 - 34.64 = 405.36. For w 59.5 the result
            ' is 406.15.
            Assert.Equal({500.0, Math.Round(500 - w - w * Math.Tan(Math.PI / 6), 2)}, Dims(db, True))
            ' The blank's width along X does not depend on the cutting mode.
            Assert.Equal(159.0, Dims(db, False).Max())
        Next
    End Sub

    <Fact>
    Public Sub GETopenPOLY_pairs_the_red_face_with_its_partner()
        NewDrawing()
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        ' The fields are set directly instead of being read through parameter().
        Dim sm As New Sheet_Metal With {.paoyu = 0.5, .value_K = 0.33, .M201 = True}
        Dim shown = Said(
            Sub()
                Dim pair = Section(0, 100, 0, 0, 60, 0)
                Dim red = CType(pair(0), Polyline), white = CType(pair(1), Polyline)
                ' Both faces red: GETopenPOLY returns no part.
                white.ColorIndex = 1
                Assert.Empty(sm.GETopenPOLY(New List(Of MText), New List(Of twoPoly) From {New twoPoly(red, white, Nothing)}, ed, 2))
                ' Neither face red: again no part.
                white.ColorIndex = 7 : red.ColorIndex = 7
                Assert.Empty(sm.GETopenPOLY(New List(Of MText), New List(Of twoPoly) From {New twoPoly(red, white, Nothing)}, ed, 2))
                red.ColorIndex = 1
                ' A red L paired with a single straight segment gives no part.
                Assert.Empty(sm.GETopenPOLY(New List(Of MText), New List(Of twoPoly) From {New twoPoly(red, Poly(False, 1, 100, 1, 1), Nothing)}, ed, 2))
                ' Drawn the other way round, the partner with a doubled vertex: its merged copy is paired.
                red = Poly(False, 60, 0, 0, 0, 0, 100) : red.ColorIndex = 1
                ' The partner repeats the vertex 1,1, so it has four vertices before merging.
                white = Poly(False, 60, 1, 1, 1, 1, 1, 1, 100)
                Dim parts = sm.GETopenPOLY(New List(Of MText) From {Note(30, 50, "L=300 左切=90,90")}, New List(Of twoPoly) From {New twoPoly(red, white, Nothing)}, ed, 2)
                Assert.Equal(3, parts(0).Poly_white.NumberOfVertices)
                ' After merging, the paired partner starts at 1,100, the end opposite to where it
                ' was drawn.
                Assert.Equal(New Point3d(1, 100, 0), parts(0).Poly_white.GetPoint3dAt(0))
                Assert.Equal(1.0, parts(0).Thickness)
                Assert.Equal(1.0, parts(0).Num)                                    ' a note without 数量= is one part
                ' Lenght is taken from the note's L=300.
                Assert.Equal(300.0, parts(0).Lenght)
            End Sub)
        Assert.Contains("未识别到表面，请将表面颜色改为红色", shown)
        Assert.Contains("无法确定表面， 仅表面颜色改为红色即可", shown)
        Assert.Contains("图形不合理，请重新绘制或重新偏移材料厚度", shown)
    End Sub

    <Fact>
    Public Sub GETopenPOLY_keeps_a_closed_section_closed_after_merging_a_doubled_vertex()
        NewDrawing()
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        ' The vertex 60,0 is repeated, so the closed red polyline has five vertices before
        ' merging.
        Dim red = Poly(True, 0, 0, 60, 0, 60, 0, 60, 100, 0, 100) : red.ColorIndex = 1
        Dim white = Poly(True, 1, 1, 59, 1, 59, 99, 1, 99)
        Dim parts = New Sheet_Metal With {.paoyu = 0.5}.GETopenPOLY(New List(Of MText), New List(Of twoPoly) From {New twoPoly(red, white, Nothing)}, ed, 2)
        Assert.Equal(4, parts(0).Poly_red.NumberOfVertices)
        Assert.True(parts(0).Poly_red.Closed)
    End Sub

    <Fact>
    Public Sub GetNewL_moves_the_chosen_end_of_a_level_edge()
        Dim level As New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0))
        ' The level edge runs 0,0 to 10,0. With 2 the end point moves to y -3, and with 1 the
        ' start point does.
        Assert.Equal(New Point3d(10, -3, 0), New ROandSM().GetNewL(level, -3, 2))
        Assert.Equal(New Point3d(0, -3, 0), New ROandSM().GetNewL(level, -3, 1))
    End Sub

    <Fact>
    Public Sub the_groove_allowance_follows_the_note_Half_and_the_K_factor()
        NewDrawing()
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        Dim pair = Section(0, 100, 0, 0, 60, 0)
        ' The lambda reruns GETopenPOLY on the same pair, with an optional note, and returns the
        ' first part's RMthickness.
        Dim allowance =
            Function(s As Sheet_Metal, txt As String) s.GETopenPOLY(If(txt Is Nothing, New List(Of MText), New List(Of MText) From {Note(30, 50, txt)}),
                New List(Of twoPoly) From {New twoPoly(pair(0), pair(1), Nothing)}, ed, 2)(0).RMthickness
        Assert.Equal(0.5, allowance(New Sheet_Metal With {.paoyu = 0.5}, Nothing))
        ' The note's 刨余=0.3 overrides paoyu.
        Assert.Equal(0.3, allowance(New Sheet_Metal With {.paoyu = 0.5}, "刨余=0.3 数量=1"))
        ' With Half set, the result is 0.5, half the thickness 1, not paoyu 0.2.
        Assert.Equal(0.5, allowance(New Sheet_Metal With {.paoyu = 0.2, .Half = True}, Nothing))
        ' With NOpc and the K factor, the result is 1 - 0.4 = 0.6, and the note is ignored.
        ' Comparing to 9 places absorbs floating-point rounding.
        Assert.Equal(1 - 0.4, allowance(New Sheet_Metal With {.NOpc = True, .KorTH_K = True, .value_K = 0.4}, "刨余=0.3 数量=1"), 9)
        Dim sm As New Sheet_Metal With {.NOpc = True, .KorTH_TH = True, .NOpc_TH = 0.85, .Half = True}
        Assert.Equal(0.85, allowance(sm, Nothing), 9)
        ' The call sets M201 on the instance.
        Assert.True(sm.M201)
    End Sub

    <Fact>
    Public Sub JM_needs_two_polylines_and_wraps_rows_after_the_set_count()
        Dim db = NewDrawing("ALL")
        ' Only the red face is added, so no pair exists and no dimension is drawn.
        Add(db, Section(0, 100, 0, 0, 60, 0)(0))
        Assert.Contains("未找到截面图", RunJM(Defaults()))
        Assert.Empty(Dims(db, False))

        db = NewDrawing("ALL", "0,0")
        For i = 0 To 2
            ' Three identical L sections 200 apart along x.
            Add(db, Section(i * 200, 100, i * 200, 0, i * 200 + 60, 0))
        Next
        Dim xml = Defaults()
        ' Pcount 2 puts at most two blanks in a row.
        xml.<Page15>.@Pcount = "2"
        RunJM(xml)
        ' Each blank has one total width dimension of 159, and its XLine1Point marks where the
        ' blank starts.
        Dim starts = All(Of RotatedDimension)(db).Where(Function(d) d.Rotation = 0 AndAlso Math.Round(d.Measurement) = 159).Select(Function(d) d.XLine1Point).ToList()
        Assert.Equal(3, starts.Count)
        ' The second blank shares the first row, at y 0.
        Assert.True(starts(1).X > 159 AndAlso starts(1).Y = 0)
        Assert.True(starts(2).X = 0 AndAlso starts(2).Y < -1000)             ' the third part starts the next row
    End Sub

    <Fact>
    Public Sub JM_draws_a_grooved_bend_on_its_own_DP_layer()
        For Each haha In {"0", "1"}
            Dim db = NewDrawing("ALL", "0,-500")
            Add(db, Section(0, 100, 0, 0, 60, 0))
            ' The ACI 2 (yellow) line touches the section's corner.
            Add(db, New Line(New Point3d(0, 0, 0), New Point3d(1, 1, 0)) With {.ColorIndex = 2})    ' a groove of the second kind
            Add(db, Note(30, 50, "L=500 左切=90,90"))
            Dim xml = Defaults()
            ' With the Deepen Layer1 setting emptied, the grooved bend is still expected on the
            ' 加深刀2 layer in both modes.
            xml.<Page6>.<Deepen>.@Layer1 = ""
            xml.<Page13>.@Haha = haha
            RunJM(xml)
            Assert.Contains("加深刀2", All(Of Line)(db).Select(Function(l) l.Layer))
        Next
    End Sub

    <Fact>
    Public Sub JM_keeps_the_bend_schematic_labels_by_the_part()
        Dim db = NewDrawing("ALL", "0,-500")
        ' A section with four bends reaching down to y -490.
        Add(db, Section(0, 0, -5, 0, -5, 10, -55, 10, -55, -490))
        Add(db, Note(-30, -100, "L=500 左切=90,90"))
        RunJM(Defaults())
        ' A label conflict the schematic cannot settle leaves its leaders as they were.
        Assert.All(All(Of MText)(db), Sub(t) Assert.InRange(t.Location.DistanceTo(New Point3d(0, -500, 0)), 0, 5000))
    End Sub
End Class
