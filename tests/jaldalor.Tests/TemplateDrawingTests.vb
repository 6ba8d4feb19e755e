Imports System.IO
Imports System.Xml
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports jaldalor

''' <summary>HDdraw and HDdrawex behind the key check, on templates written by the template package code.</summary>
Public Class TemplateDrawingTests
    Implements IDisposable

    Private Shared ReadOnly Dir As String = Path.GetDirectoryName(GetType(GETing).Assembly.Location)
    Private Shared ReadOnly SettingFile As String = Path.Combine(Dir, "setting.xml")
    Private Const Name As String = "h007测试模板"
    Private ReadOnly savedSetting As Byte() = If(File.Exists(SettingFile), File.ReadAllBytes(SettingFile), Nothing)
    Private ReadOnly xlsx As String = Path.Combine(Dir, "h007表格.xlsx")

    Public Sub Dispose() Implements IDisposable.Dispose
        If savedSetting Is Nothing Then File.Delete(SettingFile) Else File.WriteAllBytes(SettingFile, savedSetting)
        File.Delete(TemplateFile)
        File.Delete(xlsx)
    End Sub

    Private Shared ReadOnly Property TemplateFile As String
        Get
            Return Path.Combine(Dir, "template", Name & ".HDP")
        End Get
    End Property

    ' A line (0,0)-(100,0) and a line (0,20)-(100,20); a stretch region around (100,0) moving by the
    ' formula at angle ang; a label at (50,40) with the given formula.
    Private Sub MakeTemplate(vars As String, table As String, stretch As String, ang As Double, label As String)
        Dim db = NewDrawing()
        Add(db, New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)), New Line(New Point3d(0, 20, 0), New Point3d(100, 20, 0)))
        Directory.CreateDirectory(Path.Combine(Dir, "template"))
        Dim tmp = Path.Combine(Path.GetTempPath(), "h007")
        Directory.CreateDirectory(tmp)
        Dim ids As New ObjectIdCollection()
        For Each l In All(Of Line)(db)
            ids.Add(l.ObjectId)
        Next
        Using w = db.Wblock(ids, Point3d.Origin)
            w.SaveAs(Path.Combine(tmp, "t.dwg"), DwgVersion.AC1021)
        End Using
        ' Rule corners and label position are stored as base point minus the picked point.
        Dim stty = If(stretch Is Nothing, "", $"<Linear MAX_X=""-110"" MAX_Y=""-10"" MIN_X=""-90"" MIN_Y=""10"" ANG=""{ang}"" Formula=""{stretch}"" />") &
                   $"<Labelpr PositionX=""-50"" PositionY=""-40"" Width=""40"" TextHight=""5"" Formula=""{label}"" />"
        File.WriteAllText(Path.Combine(tmp, "t.xml"), $"<Base Basis_X=""0"" Basis_Y=""0""><Patname {vars} /><Basis /><Table {table} /><Stty>{stty}</Stty></Base>")
        Call New HDkeyen().HDP(Path.Combine(tmp, "t.xml"), Path.Combine(tmp, "t.dwg"), TemplateFile)
        SetSetting("Home/Module4", "ComboBox1", New GETpat().GetFile().IndexOf(Name))
    End Sub

    ' Sets a variable's value in the template, as the template manager does.
    Private Sub SetValue(var As String, value As String)
        Dim k As New HDkeyen()
        Dim x = k.HDXL(TemplateFile, Path.Combine(Path.GetTempPath(), "h007"))
        Dim doc As New XmlDocument()
        doc.Load(x)
        CType(doc.SelectSingleNode("/Base/Patname"), XmlElement).SetAttribute(var, value)
        doc.Save(x)
        k.UpdateHDP(TemplateFile, x)
    End Sub

    Private Shared Sub SetSetting(path As String, attr As String, value As Object)
        Dim doc As New XmlDocument()
        If File.Exists(SettingFile) Then doc.Load(SettingFile) Else doc.LoadXml("<Setting />")
        Dim node As XmlElement = doc.DocumentElement
        For Each part In path.Split("/"c)
            node = If(CType(node.SelectSingleNode(part), XmlElement), CType(node.AppendChild(doc.CreateElement(part)), XmlElement))
        Next
        node.SetAttribute(attr, value.ToString())
        doc.Save(SettingFile)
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
                Dim row As New Row() With {.RowIndex = CUInt(r + 1)}
                For c = 0 To rows(r).Length - 1
                    If rows(r)(c) IsNot Nothing Then row.Append(New DocumentFormat.OpenXml.Spreadsheet.Cell() With {.CellReference = ChrW(AscW("A"c) + c) & (r + 1), .DataType = CellValues.String, .CellValue = New CellValue(rows(r)(c))})
                Next
                data.Append(row)
            Next
            wb.Workbook.AppendChild(New Sheets()).Append(New Sheet() With {.Id = wb.GetIdOfPart(ws), .SheetId = 1UI, .Name = "Sheet1"})
        End Using
        SetSetting("Page24", "Path", xlsx)
        SetSetting("Page24", "Count", 2)
        SetSetting("Page24", "Spacing", 50)
    End Sub

    Private Shared Function Texts(db As Database) As String()
        Return All(Of MText)(db).Select(Function(m) m.Contents).ToArray()
    End Function

    <Fact>
    Public Sub HDdraw_places_the_template_stretched_and_labelled_at_each_value()
        MakeTemplate("L=""300""", "", "L-100", 0, "#L#=L")
        Dim db = NewDrawing("0,0")
        Call New GETing().HDdrawRun()
        SetValue("L", "500")
        Host.Feed("0,-1000")
        Call New GETing().HDdrawRun()
        Dim lines = All(Of Line)(db).Where(Function(l) l.StartPoint.Y = 0 OrElse l.StartPoint.Y = -1000).OrderByDescending(Function(l) l.StartPoint.Y).ToArray()
        Assert.Equal({300.0, 500.0}, lines.Select(Function(l) Math.Round(l.Length, 6)))
        Assert.Equal({"L=300", "L=500"}, Texts(db))
        Assert.False(File.Exists(Path.Combine(Dir, "Buckle", "Buckle2", "HDdata.dwg")))
    End Sub

    <Fact>
    Public Sub HDdrawex_places_one_drawing_per_row()
        MakeTemplate("L="""" W=""""", "L=""长度"" W=""宽度""", "L-100", 0, "W")
        WriteXlsx({"长度", "宽度"}, {"300", "7"}, {"500", "8"})
        Dim db = NewDrawing("0,0")
        Call New GETing().HDdrawexRun()
        Dim lines = All(Of Line)(db).Where(Function(l) l.StartPoint.Y = 0).OrderBy(Function(l) l.StartPoint.X).ToArray()
        ' The second drawing starts one drawing's width plus Spacing to the right.
        Assert.Equal({0.0, 350.0}, lines.Select(Function(l) Math.Round(l.StartPoint.X, 6)))
        Assert.Equal({300.0, 500.0}, lines.Select(Function(l) Math.Round(l.Length, 6)))
        Assert.Equal({"7", "8"}, Texts(db))
    End Sub

    <Fact>
    Public Sub A_stretch_rule_moves_only_the_line_ends_inside_its_region_by_the_formula_along_its_angle()
        MakeTemplate("L=""400""", "", "sqrt(L)", Math.PI / 2, "")
        Dim db = NewDrawing("0,0")
        Call New GETing().HDdrawRun()
        Dim lines = All(Of Line)(db).OrderBy(Function(l) l.StartPoint.Y).ToArray()
        Assert.Equal(New Point3d(0, 0, 0), lines(0).StartPoint)
        Assert.Equal(100, lines(0).EndPoint.X, 6)
        Assert.Equal(20, lines(0).EndPoint.Y, 6)
        Assert.Equal(New Point3d(100, 20, 0), lines(1).EndPoint)
    End Sub

    <Fact>
    Public Sub A_label_keeps_the_text_between_hashes_and_whole_words_only_and_a_template_without_regions_is_drawn()
        MakeTemplate("L=""7""", "", Nothing, 0, "#L# = L, LW")
        Dim db = NewDrawing("0,0")
        Call New GETing().HDdrawRun()
        Assert.Equal({"L = 7, LW"}, Texts(db))
        Assert.Equal(2, All(Of Line)(db).Count)
    End Sub

    <Fact>
    Public Sub HDdrawex_stops_at_the_first_row_with_an_empty_cell()
        MakeTemplate("L="""" W=""""", "L=""长度"" W=""宽度""", "L-100", 0, "W")
        WriteXlsx({"长度", "宽度"}, {"300", "7"}, {"500", Nothing}, {"600", "9"})
        Dim db = NewDrawing("0,0")
        Call New GETing().HDdrawexRun()
        Assert.Equal({"7"}, Texts(db))
        Assert.Equal(2, All(Of Line)(db).Count)
    End Sub
End Class
