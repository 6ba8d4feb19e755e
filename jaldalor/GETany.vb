' Reads cells from the first worksheet of an Open XML spreadsheet, and reads attribute values from
' a setting.xml file that sits beside the running assembly. GETexc scans the sheet for a cell
' whose text equals a given name. Each cell's text is resolved by GetCellValue, and the first
' match's reference is split into column letters and row digits, which are stored in an EXc.
' GetCellValueByPosition works the other way: it reopens the file read-only and reads the cell at
' a given row number and column letters. The GETvalue readers build an XPath under /Setting from
' one or two element names plus an attribute name, and pass it to GETSETstring, which loads the
' XML file anew on every call.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Public Class GETex
    ''' <summary>
    ''' Scanning goes row by row in the order the rows are stored, and returns at the first cell
    ''' whose resolved text equals name.
    ''' </summary>
    Public Function GETexc(name As String, filePath As String) As EXc
        Dim ex As GETvalue = New GETvalue()
        Using spreadsheet As SpreadsheetDocument = SpreadsheetDocument.Open(filePath, False)
            Dim workbook As WorkbookPart = spreadsheet.WorkbookPart
            ' Only the first sheet in workbook order is searched; its Id links to the worksheet
            ' part holding the rows.
            Dim sheet As Sheet = workbook.Workbook.Descendants(Of Sheet)().First()
            Dim rows As List(Of Row) = DirectCast(workbook.GetPartById(sheet.Id), WorksheetPart).Worksheet.Descendants(Of Row)().ToList()
            For i As Integer = 0 To rows.Count - 1
                Dim cells As List(Of Cell) = rows(i).Descendants(Of Cell)().ToList()
                For Each cell As Cell In cells
                    If GetCellValue(cell, workbook) = name Then
                        ' For a cell reference "AB12", the column is "AB" and the row is 12.
                        Dim columnName As String = GetColumnReference(cell.CellReference)
                        Dim rowNumber As Integer = GetRowNumber(cell.CellReference)
                        Return New EXc(rowNumber, columnName)
                    End If
                Next

            Next

        End Using

        ' Row 0 with an empty column tells the caller that no cell matched.
        Return New EXc(0, "")
    End Function

    Public Function GetColumnReference(cellRef As String) As String
        ' Removing every digit leaves the column letters, so "C7" gives "C".
        Return Regex.Replace(cellRef, "[0-9]", "")
    End Function

    ' 使用正则表达式获取行号
    Public Function GetRowNumber(cellRef As String) As String
        ' Removing the uppercase letters leaves the row digits, so "C7" gives "7".
        Return Regex.Replace(cellRef, "[A-Z]", "")
    End Function


    ' 获取单元格的值，支持共享字符串
    Public Function GetCellValue(cell As Cell, wbPart As WorkbookPart) As String
        ' Cells with no value element, including inline-string cells, read as empty text.
        If cell.CellValue Is Nothing Then
            Return ""
        End If

        Dim value As String = cell.CellValue.Text

        ' A shared-string cell stores an index into the workbook's shared string table, so a
        ' stored "3" returns the text of the fourth entry; other cells return their stored text as
        ' is.
        If cell.DataType IsNot Nothing AndAlso cell.DataType.Value = CellValues.SharedString Then
            Return wbPart.SharedStringTablePart.SharedStringTable.ElementAt(Integer.Parse(value)).InnerText
        End If

        Return value
    End Function

    Public Function GetCellValueByPosition(filePath As String, rowNumber As Integer, columnLetter As String) As String
        Using spreadsheetDocument As SpreadsheetDocument = SpreadsheetDocument.Open(filePath, False)
            Dim workbookPart As WorkbookPart = spreadsheetDocument.WorkbookPart
            Dim sheet As Sheet = workbookPart.Workbook.Descendants(Of Sheet)().First()
            Dim worksheetPart As WorksheetPart = DirectCast(workbookPart.GetPartById(sheet.Id), WorksheetPart)
            Dim rowIndex As UInteger = CUInt(rowNumber)

            ' 获取指定的行
            Dim row = worksheetPart.Worksheet.Descendants(Of Row)().FirstOrDefault(Function(r) r.RowIndex IsNot Nothing AndAlso r.RowIndex.Value = rowIndex)

            If row IsNot Nothing Then
                ' 遍历行中的单元格，查找指定的列
                Dim cellReference As String = $"{columnLetter.ToUpper()}{rowNumber}"
                Dim cell = row.Descendants(Of Cell)().FirstOrDefault(Function(c) c.CellReference?.Value?.ToUpper() = cellReference)

                If cell IsNot Nothing Then
                    ' 找到指定行列的单元格，返回其值
                    Return GetCellValue(cell, workbookPart)
                End If
            End If
        End Using

        ' 如果找不到指定的单元格，返回空字符串
        Return ""
    End Function

End Class

''' <summary>
''' Holds the row number and column letters of a cell found by GETexc.
''' </summary>
Public Class EXc

    Public ro As Integer

    Public co As String

    Public Sub New(ro As Integer, co As String)

        Me.ro = ro

        Me.co = co

    End Sub

End Class
Public Class GETvalue
    ' 读取布尔值

    Function GETBoolean(path1 As String, path2 As String, name As String) As Boolean
        Dim value As String
        If path2 <> "" Then
            ' For path1 "Main", path2 "Port" and name "value", the query is
            ' /Setting/Main/Port/@value.
            value = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        End If
        If path2 = "" Then
            value = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If
        ' Only the string "1" counts as True
        If value = "1" Then
            Return True
        Else
            Return False
        End If
    End Function

    ' 读取字符串
    Function GETstring(path1 As String, path2 As String, name As String) As String
        If path2 <> "" Then
            Dim value As String = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
            Return value
        ElseIf path2 = "" Then
            Dim value As String = GETSETstring("/Setting/" & path1 & "/@" & name)
            Return value
        End If
    End Function


    ' 读取浮点数

    Function GETdouble(path1 As String, path2 As String, name As String) As String

        Dim tempValue As String

        If path2 <> "" Then
            tempValue = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        End If
        If path2 = "" Then
            tempValue = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If
        Dim doubleValue As Double
        ' Parsing uses the current culture, and text that is missing or cannot be parsed yields
        ' "0".
        If Double.TryParse(tempValue, doubleValue) Then
            Return CStr(doubleValue)
        End If
        Return CStr(0)
    End Function

    ' 读取指定字符串
    Function GETSETstring(name As String) As String
        Try
            ' 获取当前执行程序集的目录
            Dim currentDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
            Dim filePath As String = Path.Combine(currentDirectory, "setting.xml")

            ' 检查文件是否存在
            If Not File.Exists(filePath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If

            ' 加载XML文件
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(filePath)

            ' 选择指定节点并返回其值
            Dim node As XmlNode = xmlDoc.SelectSingleNode(name)
            ' A query that matches nothing returns empty text; an attribute node returns its text.
            Return If(node IsNot Nothing, node.Value, String.Empty)
        Catch ex As Exception
        End Try
    End Function

End Class
