Imports System.IO

''' <summary>Sets attributes of /Setting/page[/sub] in the setting.xml that GETvalue reads (beside valrirel.dll).</summary>
Public Module Settings
    Public Sub SetSetting(page As String, ParamArray nameValues As String())
        Dim file = Path.Combine(Path.GetDirectoryName(GetType(valrirel.GETvalue).Assembly.Location), "setting.xml")
        Dim doc = If(IO.File.Exists(file), XDocument.Load(file), New XDocument(New XElement("Setting")))
        Dim el = doc.Root
        For Each name In page.Split("/"c)
            If el.Element(name) Is Nothing Then el.Add(New XElement(name))
            el = el.Element(name)
        Next
        For i = 0 To nameValues.Length - 1 Step 2
            el.SetAttributeValue(nameValues(i), nameValues(i + 1))
        Next
        Dim tmp = file & "." & Guid.NewGuid().ToString("N")
        doc.Save(tmp)
        If IO.File.Exists(file) Then IO.File.Replace(tmp, file, Nothing) Else IO.File.Move(tmp, file)
    End Sub
End Module
