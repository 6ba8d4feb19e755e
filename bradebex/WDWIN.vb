' Plain data holders for AutoCAD geometry with no logic beyond their constructors: four polylines
' grouped together, a segment given by start and end points plus a number, four such segments
' keyed by side with an optional width and height, an angle pair with two DT values and their type
' flags, and four per-side booleans. Each constructor copies its arguments straight into public
' properties, which callers may overwrite later.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Class TWpoly
    Public Property outside1 As Polyline
    Public Property outside2 As Polyline
    Public Property back1 As Polyline
    Public Property back2 As Polyline
    Public Sub New(outside1 As Polyline, outside2 As Polyline, back1 As Polyline, back2 As Polyline)
        Me.outside1 = outside1
        Me.outside2 = outside2
        Me.back1 = back1
        Me.back2 = back2
    End Sub
End Class
Public Class Stpt
    Public Property st As Point3d
    Public Property en As Point3d
    Public Property CC As Double
    Public Sub New(st As Point3d, en As Point3d, CC As Double)
        Me.st = st
        Me.en = en
        Me.CC = CC
    End Sub
End Class

Public Class AllStpt
    Public Property left As Stpt
    Public Property right As Stpt
    Public Property up As Stpt
    Public Property lower As Stpt
    Public Property W As Double
    Public Property H As Double
    ''' <summary>
    ''' This overload leaves W and H at zero, so code reading them cannot tell "unset" from a real
    ''' zero size.
    ''' </summary>
    Public Sub New(left As Stpt, right As Stpt, up As Stpt, lower As Stpt)
        Me.left = left
        Me.right = right
        Me.up = up
        Me.lower = lower
        W = 0
        H = 0
    End Sub
    Public Sub New(left As Stpt, right As Stpt, up As Stpt, lower As Stpt, W As Double, H As Double)
        Me.left = left
        Me.right = right
        Me.up = up
        Me.lower = lower
        Me.W = W
        Me.H = H
    End Sub

End Class
Public Class AngelDT
    Public Property Angle1 As Double
    Public Property Angle2 As Double
    Public Property DT1 As Double
    Public Property DT2 As Double
    Public Property DT1type As Boolean
    Public Property DT2type As Boolean
    ''' <summary>
    ''' Angles and DT values stay at zero here; both type flags start false.
    ''' </summary>
    Public Sub New()
        DT1type = False
        DT2type = False
    End Sub
    Public Sub New(ByVal Angle1 As Double, ByVal Angle2 As Double, ByVal DT1 As Double, ByVal DT2 As Double)
        ' Degrees become radians by multiplying by pi/180, so 90 is stored as about 1.5708. Angle1
        ' and Angle2 set directly through the properties skip this conversion.
        Me.Angle1 = Angle1 * 0.017453292519943295
        Me.DT1 = DT1
        Me.Angle2 = Angle2 * 0.017453292519943295
        Me.DT2 = DT2
        DT1type = False
        DT2type = False
    End Sub
End Class
Public Class TMN
    Public Property Ltmn As Boolean
    Public Property Rtmn As Boolean
    Public Property Utmn As Boolean
    Public Property Dtmn As Boolean
    Public Sub New(Ltmn As Boolean, Rtmn As Boolean, Utmn As Boolean, Dtmn As Boolean)
        Me.Ltmn = Ltmn
        Me.Rtmn = Rtmn
        Me.Utmn = Utmn
        Me.Dtmn = Dtmn
    End Sub
End Class
