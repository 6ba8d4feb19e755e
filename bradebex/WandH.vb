''' <summary>
''' Holds a string Number and two Double values, W and H, each kept in a private field behind a
''' plain property. The constructor assigns all three through those properties, so its string W
''' argument is converted to Double when set.
''' </summary>
Public Class WandH
    Private _Number As String
    Private _W As Double
    Private _H As Double


    Public Property Number() As String
        Get
            Return _Number
        End Get
        Set(ByVal value As String)
            _Number = value
        End Set
    End Property

    Public Property W() As Double
        Get
            Return _W
        End Get
        Set(ByVal value As Double)
            _W = value
        End Set
    End Property

    Public Property H() As Double
        Get
            Return _H
        End Get
        Set(ByVal value As Double)
            _H = value
        End Set
    End Property

    Sub New(ByVal Number As String, ByVal W As String, ByVal H As Double)
        Me.Number = Number
        Me.W = W
        Me.H = H
    End Sub
End Class
