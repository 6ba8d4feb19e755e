' Holds a rotated dimension together with an angle, both set by the constructor.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class DIMst
    Public Property dims As RotatedDimension
    Public Property Angle As Double

    Public Sub New(dims As RotatedDimension, Angle As Double)
        Me.dims = dims
        Me.Angle = Angle
    End Sub
End Class
