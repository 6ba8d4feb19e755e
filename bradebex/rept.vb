''' <summary>
''' Holds two Double angles, the integers DT1 and DT2, and STlength in public fields; the
''' constructor sets all five, and callers may change them later.
''' </summary>
Public Class Rept
    Public Angle1, Angle2 As Double
    Public DT1, DT2 As Integer
    Public STlength As Double
    Public Sub New(Angle1 As Double, Angle2 As Double, DT1 As Integer, DT2 As Integer, STlength As Double)
        Me.Angle1 = Angle1
        Me.Angle2 = Angle2
        Me.DT1 = DT1
        Me.DT2 = DT2
        Me.STlength = STlength
    End Sub
End Class
