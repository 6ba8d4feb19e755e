' Holds plain data on AutoCAD geometry types: two corner points with a vector, and a text label's
' position, width, text height and string.
Imports Autodesk.AutoCAD.Geometry

Public Class Linear
    Public Property max As Point3d
    Public Property min As Point3d
    Public Property vector As Vector3d
    ''' <summary>
    ''' Values are stored as given, with no check that max lies above min.
    ''' </summary>
    Sub New(max As Point3d, min As Point3d, vector As Vector3d)
        Me.max = max
        Me.min = min
        Me.vector = vector
    End Sub


End Class
Public Class Labelpr
    Public Property position As Point3d
    Public Property Width As Double
    Public Property TextHight As Double
    Public Property Text As String
    Sub New(position As Point3d, Width As Double, TextHight As Double, Text As String)
        Me.position = position
        Me.Width = Width
        Me.TextHight = TextHight
        Me.Text = Text
    End Sub
End Class
