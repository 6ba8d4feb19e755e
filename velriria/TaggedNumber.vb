''' <summary>
''' An offset along a partition with what lies there: "A" a crossing partition, "K" a back slot
''' (Solid_cabinet sorts these by Value and pairs starts with ends by index).
''' </summary>
Public Class TaggedNumber
    Public Property Value As Double
    Public Property Label As String
    Public Sub New(value As Double, label As String)
        Me.Value = value
        Me.Label = label
    End Sub
End Class
