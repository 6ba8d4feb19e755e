Namespace SoftKey
''' <summary>
''' Holds a string position paired with a Double value; the constructor sets both, and plain
''' properties read and write them.
''' </summary>
Public Class DEEP
    Private _position As String
    Private _value As Double

    Public Property position As String
        Get
            Return _position
        End Get
        Set(value As String)
            _position = value
        End Set
    End Property

    Public Property value As Double
        Get
            Return _value
        End Get
        Set(value As Double)
            _value = value
        End Set
    End Property

    Public Sub New(position As String, value As Double)
        Me.position = position
        Me.value = value
    End Sub
End Class
End Namespace
