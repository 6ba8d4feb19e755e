''' <summary>
''' A template variable: its name and value from /Base/Patname, and for HDdrawex the cell of its
''' column header in the spreadsheet.
''' </summary>
Public Class Patname
    Public Property name As String
    Public Property value As String
    Public Property EXC As EXc
    Sub New(name As String, value As String, EXC As EXc)
        Me.name = name
        Me.value = value
        Me.EXC = EXC
    End Sub
End Class
