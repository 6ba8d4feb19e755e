Imports System.IO
Imports System.Xml
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports CalbeTor
Imports jaldalor

''' <summary>HDdraw and HDdrawex behind the key check, on templates made by Savpt, hdlineea and hdlabelea.</summary>
Public Class TemplateDrawingTests
    Implements IDisposable

    Private Shared ReadOnly Bth As String = Path.Combine(Dir, "template", "bth.xml")
    Private Shared ReadOnly TemplateFile As String = Path.Combine(Dir, "template", "h007测试模板.HDP")
    Private ReadOnly savedSetting As Byte() = If(File.Exists(SettingFile), File.ReadAllBytes(SettingFile), Nothing)
    Private ReadOnly savedBth As Byte() = If(File.Exists(Bth), File.ReadAllBytes(Bth), Nothing)
    Private ReadOnly xlsx As String = Path.Combine(Dir, "h007表格.xlsx")

    ''' <summary>
    ''' Runs after each test. It puts back the setting and bth bytes captured when the instance was
    ''' built, or deletes files that did not exist then. The template and workbook are always
    ''' deleted, since File.Delete does nothing for a missing file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If savedSetting Is Nothing Then File.Delete(SettingFile) Else File.WriteAllBytes(SettingFile, savedSetting)
        If savedBth Is Nothing Then File.Delete(Bth) Else File.WriteAllBytes(Bth, savedBth)
        File.Delete(TemplateFile)
        File.Delete(xlsx)
    End Sub

    ' A template made by Savpt from a line (0,0)-(100,0) and a line (0,20)-(100,20), hdlineea with a
    ' region around (100,0) stretching towards (dx,dy), and hdlabelea with a box around (50,40); then
    ' the formulas and table names are set as the template manager sets them.
    Private Sub MakeTemplate(vars As String(), dx As Integer, dy As Integer, stretch As String, label As String, ParamArray table As String())
        ' The drawing the template is saved from is two horizontal lines, each 100 long and 20
        ' apart.
        Add(NewDrawing(), New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)), New Line(New Point3d(0, 20, 0), New Point3d(100, 20, 0)))
        Directory.CreateDirectory(Path.GetDirectoryName(Bth))
        ' Each variable becomes NameN, counting from 1. For example, {"L","W"} writes <Name
        ' Name1="L" Name2="W" />.
        File.WriteAllText(Bth, "<Name " & String.Join(" ", vars.Select(Function(v, i) $"Name{i + 1}=""{v}""")) & " />")
        ' The template name is stored without its extension, so it matches the entries searched by
        ' IndexOf below.
        Call New Setting().save("/Setting/Page21/@Name", Path.GetFileNameWithoutExtension(TemplateFile))
        Host.Feed("ALL")
        Call New GETent().stget()
        ' IndexOf gives -1 when GETpat's list does not contain the template name.
        Call New Setting().save("/Setting/Page21/@ComboBox1", New GETpat().GetFile().IndexOf(Path.GetFileNameWithoutExtension(TemplateFile)))
        If stretch IsNot Nothing Then
            ' The inputs are the two corners of a window around (100,0), the base point (100,0),
            ' and the target (100+dx, dy). With dx 10 and dy 0, the target is (110,0).
            Host.Feed("90,-10", "110,10", "100,0", $"{100 + dx},{dy}")
            Call New GETent().lineEA()
            SetAttr("//Linear", "Formula", stretch)
        End If
        Host.Feed("30,37.5", "70,42.5")
        Call New GETent().LabelEA()
        ' ToList copies the open forms first, so closing one does not change the collection being
        ' looped over.
        For Each f In System.Windows.Forms.Application.OpenForms.OfType(Of Form21)().ToList()
            f.Close()
        Next
        SetAttr("//Labelpr", "Formula", label)
        ' Table name t is written as the attribute named by variable t, so table may not hold more
        ' entries than vars.
        For t = 0 To table.Length - 1
            SetAttr("/Base/Table", vars(t), table(t))
        Next
        Call New Setting().save("/Setting/Home/Module4/@ComboBox1", New GETpat().GetFile().IndexOf(Path.GetFileNameWithoutExtension(TemplateFile)))
    End Sub

    ' Sets an attribute of the template's XML, as the template manager does.
    Private Sub SetAttr(xpath As String, attr As String, value As String)
        ' The XML is taken out of the template into the temp folder, edited, written back with
        ' UpdateHDP, and then the extracted copy is deleted.
        Dim k As New jaldalor.HDkeyen()
        Dim x = k.HDXL(TemplateFile, Path.Combine(Path.GetTempPath(), "h007"))
        Dim doc As New XmlDocument()
        doc.Load(x)
        ' If the XPath matches nothing, CType gives Nothing and the SetAttribute call throws,
        ' failing the test.
        CType(doc.SelectSingleNode(xpath), XmlElement).SetAttribute(attr, value)
        doc.Save(x)
        k.UpdateHDP(TemplateFile, x)
        File.Delete(x)
    End Sub

    ' A one-sheet workbook: the header row, then the rows (Nothing leaves a cell out).
    Private Sub WriteXlsx(ParamArray rows As String()())
        Using d = SpreadsheetDocument.Create(xlsx, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
            Dim wb = d.AddWorkbookPart()
            wb.Workbook = New Workbook()
            Dim ws = wb.AddNewPart(Of WorksheetPart)()
            Dim data As New SheetData()
            ws.Worksheet = New Worksheet(data)
            For r = 0 To rows.Length - 1
                ' RowIndex is 1-based, so the header, rows(0), becomes spreadsheet row 1.
                Dim row As New Row() With {.RowIndex = CUInt(r + 1)}
                For c = 0 To rows(r).Length - 1
                    ' The column letter is A plus the index: c = 1 in row index 1 gives "B2". This
                    ' only covers 26 columns. Skipped Nothing cells do not shift later cells,
                    ' because each cell keeps its own letter.
                    If rows(r)(c) IsNot Nothing Then row.Append(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.CellReference = ChrW(AscW("A"c) + c) & (r + 1), .DataType = CellValues.String, .CellValue = New CellValue(rows(r)(c))})
                Next
                data.Append(row)
            Next
            ' The single sheet is linked to the worksheet part through that part's relationship
            ' id.
            wb.Workbook.AppendChild(New Sheets()).Append(New Sheet() With {.Id = wb.GetIdOfPart(ws), .SheetId = 1UI, .Name = "Sheet1"})
        End Using
        Call New Setting().save("/Setting/Page24/@Path", xlsx)
        Call New Setting().save("/Setting/Page24/@Count", 2)
        ' The HDdrawex test relies on this Spacing of 50 to place the second drawing.
        Call New Setting().save("/Setting/Page24/@Spacing", 50)
    End Sub

    ''' <summary>
    ''' Returns the contents of every MText, in the order All yields them.
    ''' </summary>
    Private Shared Function Texts(db As Database) As String()
        Return All(Of MText)(db).Select(Function(m) m.Contents).ToArray()
    End Function

    <Fact>
    Public Sub HDdraw_places_the_template_stretched_and_labelled_at_each_value()
        ' The stretch target is 10 to the right of (100,0). L-100 stretches by L minus 100, and
        ' the label writes "L=" followed by L.
        MakeTemplate({"L"}, 10, 0, "L-100", "#L#=L")
        SetAttr("/Base/Patname", "L", "300")
        Dim db = NewDrawing("0,0")
        Call New GETing().HDdrawRun()
        SetAttr("/Base/Patname", "L", "500")
        ' The second insertion point is 1000 lower, so its lines are found at Y -1010 instead of
        ' -10. Sorting by descending Y puts the first drawing first.
        Host.Feed("0,-1000")
        Call New GETing().HDdrawRun()
        Dim lines = All(Of Line)(db).Where(Function(l) Math.Abs(l.StartPoint.Y + 10) < 0.001 OrElse Math.Abs(l.StartPoint.Y + 1010) < 0.001).OrderByDescending(Function(l) l.StartPoint.Y).ToArray()
        ' Each stretched line ends up exactly L long.
        Assert.Equal({300.0, 500.0}, lines.Select(Function(l) Math.Round(l.Length, 6)))
        Assert.Equal({"L=300", "L=500"}, Texts(db))
    End Sub

    <Fact>
    Public Sub HDdrawex_places_one_drawing_per_row()
        MakeTemplate({"L", "W"}, 10, 0, "L-100", "#L#=L,#W#=W", "长度", "宽度")
        WriteXlsx({"长度", "宽度"}, {"300", "7"}, {"500", "8"})
        Dim db = NewDrawing("0,0")
        Call New GETing().HDdrawexRun()
        Dim lines = All(Of Line)(db).Where(Function(l) Math.Abs(l.StartPoint.Y + 10) < 0.001).OrderBy(Function(l) l.StartPoint.X).ToArray()
        ' The second drawing starts one drawing's width plus Spacing to the right.
        Assert.Equal({-50.0, 300.0}, lines.Select(Function(l) Math.Round(l.StartPoint.X, 6)))
        Assert.Equal({300.0, 500.0}, lines.Select(Function(l) Math.Round(l.Length, 6)))
        Assert.Equal({"L=300,W=7", "L=500,W=8"}, Texts(db))
    End Sub

    <Fact>
    Public Sub A_stretch_rule_moves_only_the_line_ends_inside_its_region_by_the_formula_along_its_angle()
        ' A target of (100,10) stretches straight up. sqrt(400) = 20 moves the line end inside the
        ' region up by 20.
        MakeTemplate({"L"}, 0, 10, "sqrt(L)", "")
        SetAttr("/Base/Patname", "L", "400")
        Dim db = NewDrawing("50,10")
        Call New GETing().HDdrawRun()
        ' Only (100,0) lies in the window from (90,-10) to (110,10). So the lower line's end rises
        ' to (100,20), while the upper line is untouched.
        Dim lines = All(Of Line)(db).OrderBy(Function(l) l.StartPoint.Y).ToArray()
        Assert.Equal(New Point3d(0, 0, 0), lines(0).StartPoint)
        Assert.Equal(100, lines(0).EndPoint.X, 6)
        Assert.Equal(20, lines(0).EndPoint.Y, 6)
        Assert.Equal(New Point3d(100, 20, 0), lines(1).EndPoint)
    End Sub

    <Fact>
    Public Sub A_stretch_formula_with_a_power_ending_another_one_takes_each_power_on_its_own()
        ' With L 12, 2^2+L^2 = 4 + 144 = 148, added to the line's original 100.
        MakeTemplate({"L"}, 10, 0, "2^2+L^2", "")
        SetAttr("/Base/Patname", "L", "12")
        Dim db = NewDrawing("50,10")
        Call New GETing().HDdrawRun()
        Assert.Equal(100 + 148, All(Of Line)(db).Max(Function(l) l.Length), 6)
    End Sub

    <Fact>
    Public Sub A_label_keeps_the_text_between_hashes_and_whole_words_only_and_a_template_without_regions_is_drawn()
        ' Passing Nothing for the stretch skips the lineEA step, so the template has no stretch
        ' region.
        MakeTemplate({"W", "N"}, 0, 0, Nothing, "#W#=W,#N#=N, NW")
        SetAttr("/Base/Patname", "W", "300")
        SetAttr("/Base/Patname", "N", "2")
        Dim db = NewDrawing("50,10")
        Call New GETing().HDdrawRun()
        ' W and N are replaced only between hashes, so the whole word NW is left as it is.
        Assert.Equal({"W=300,N=2, NW"}, Texts(db))
        ' The text stays at the centre of the label box fed in MakeTemplate.
        Assert.Equal(New Point3d(50, 40, 0), All(Of MText)(db)(0).Location)
        ' Both template lines are drawn even without a stretch region.
        Assert.Equal(2, All(Of Line)(db).Count)
    End Sub

    <Fact>
    Public Sub A_stretch_region_cancelled_at_its_start_point_is_not_added_to_the_template()
        MakeTemplate({"W"}, 0, 0, Nothing, "W")
        Host.Feed("90,-10", "110,10")          ' the region, then no start point: cancelled
        Call New GETent().lineEA()
        ' Only the label entry is listed; the cancelled region added nothing.
        Assert.Equal({"文字标签=  W"}, New Setting().getStty(Path.GetFileNameWithoutExtension(TemplateFile)))
    End Sub

    <Fact>
    Public Sub HDdrawex_stops_at_the_first_row_with_an_empty_cell()
        MakeTemplate({"L", "W"}, 10, 0, "L-100", "W", "长度", "宽度")
        ' Row 3 has an empty second cell, so neither it nor row 4 is drawn.
        WriteXlsx({"长度", "宽度"}, {"300", "7"}, {"500", Nothing}, {"600", "9"})
        Dim db = NewDrawing("0,0")
        Call New GETing().HDdrawexRun()
        ' Only the first data row is drawn, giving one label and the template's two lines.
        Assert.Equal({"7"}, Texts(db))
        Assert.Equal(2, All(Of Line)(db).Count)
    End Sub
End Class
