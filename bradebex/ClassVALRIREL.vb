' Defines plain mutable containers that group AutoCAD polylines, points and numbers so other code
' can pass them around as one value. None of the classes computes anything. Smpoly pairs two
' polylines with a thickness. TWOsmpoly pairs two Smpoly objects with integers, a point and two
' thicknesses, and TMop wraps a TWOsmpoly together with a DTpt and further numbers. TMpt groups
' four DTpt objects, and PCline holds three doubles. Every constructor with parameters assigns
' them through the public properties without validation, so callers are responsible for keeping
' the stored values consistent.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Holds two Polyline references and a thickness. The polylines are stored by reference, so changes
''' made to those entities elsewhere show through this object, and Nothing is accepted.
''' </summary>
Public Class Smpoly

    Private _Red As Autodesk.AutoCAD.DatabaseServices.Polyline
    Public Property Red() As Autodesk.AutoCAD.DatabaseServices.Polyline
        Get
            ' Assigning to the property name inside Get sets the return value in VB, so the getter
            ' simply returns the backing field.
            Red = _Red
        End Get
        Set(ByVal value As Autodesk.AutoCAD.DatabaseServices.Polyline)
            _Red = value
        End Set
    End Property


    ''' <summary>
    ''' Independent of Red: the two polylines may be the same object or Nothing, since neither
    ''' setter checks.
    ''' </summary>
    Private _back As Autodesk.AutoCAD.DatabaseServices.Polyline
    Public Property back() As Autodesk.AutoCAD.DatabaseServices.Polyline
        Get
            back = _back
        End Get
        Set(ByVal value As Autodesk.AutoCAD.DatabaseServices.Polyline)
            _back = value
        End Set
    End Property

    ''' <summary>
    ''' Any Double is accepted, including zero or negative values. This is separate from
    ''' TWOsmpoly.Thickness, and nothing keeps the two in step.
    ''' </summary>
    Private _Thickness As Double
    Public Property Thickness() As Double
        Get
            Thickness = _Thickness
        End Get
        Set(ByVal value As Double)
            _Thickness = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter names hide the property names inside this constructor, which is why each
    ''' assignment is qualified with Me. Without Me, Red = Red would assign the parameter to itself,
    ''' and the property would stay Nothing.
    ''' </summary>
    Public Sub New(ByVal Red As Autodesk.AutoCAD.DatabaseServices.Polyline, ByVal back As Autodesk.AutoCAD.DatabaseServices.Polyline, ByVal Thickness As Double)
        Me.Red = Red
        Me.back = back
        Me.Thickness = Thickness
    End Sub

End Class
''' <summary>
''' Combines two Smpoly objects with five Integer values, a point and two thicknesses. The integers
''' are stored with no range check, so any bounds they must respect are left to the code that reads
''' them.
''' </summary>
Public Class TWOsmpoly
    Private _TPoly As Smpoly
    Public Property TPoly() As Smpoly
        Get
            TPoly = _TPoly
        End Get
        Set(ByVal value As Smpoly)
            _TPoly = value
        End Set
    End Property

    Private _VPoly As Smpoly
    Public Property VPoly() As Smpoly
        Get
            VPoly = _VPoly
        End Get
        Set(ByVal value As Smpoly)
            _VPoly = value
        End Set
    End Property

    Private _QDT As Integer
    Public Property QDT() As Integer
        Get
            QDT = _QDT
        End Get
        Set(ByVal value As Integer)
            _QDT = value
        End Set
    End Property
    Private _TstPt As Integer
    Public Property TstPt() As Integer
        Get
            TstPt = _TstPt
        End Get
        Set(ByVal value As Integer)
            _TstPt = value
        End Set
    End Property

    Private _VstPt As Integer
    Public Property VstPt() As Integer
        Get
            VstPt = _VstPt
        End Get
        Set(ByVal value As Integer)
            _VstPt = value
        End Set
    End Property

    Private _TDt As Integer
    Public Property TDt() As Integer
        Get
            TDt = _TDt
        End Get
        Set(ByVal value As Integer)
            _TDt = value
        End Set
    End Property

    Private _VDt As Integer
    Public Property VDt() As Integer
        Get
            VDt = _VDt
        End Get
        Set(ByVal value As Integer)
            _VDt = value
        End Set
    End Property

    ''' <summary>
    ''' Point3d is a structure, so the point is copied on every get and set. The stored point
    ''' changes only when a new Point3d is assigned here.
    ''' </summary>
    Private _Xpt As Autodesk.AutoCAD.Geometry.Point3d
    Public Property Xpt() As Autodesk.AutoCAD.Geometry.Point3d
        Get
            Xpt = _Xpt
        End Get
        Set(ByVal value As Autodesk.AutoCAD.Geometry.Point3d)
            _Xpt = value
        End Set
    End Property

    Private _Thickness As Double
    Public Property Thickness() As Double
        Get
            Thickness = _Thickness
        End Get
        Set(ByVal value As Double)
            _Thickness = value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from Thickness; nothing derives one from the other.
    ''' </summary>
    Private _RMThickness As Double
    Public Property RMThickness() As Double
        Get
            RMThickness = _RMThickness
        End Get
        Set(ByVal value As Double)
            _RMThickness = value
        End Set
    End Property


    ''' <summary>
    ''' All ten arguments are required. The two Smpoly references are shared with the caller rather
    ''' than copied, so later changes to them are visible here.
    ''' </summary>
    Public Sub New(ByVal TPoly As Smpoly, ByVal VPoly As Smpoly, ByVal QDT As Integer, ByVal TstPt As Integer, ByVal VstPt As Integer, ByVal TDt As Integer, ByVal VDt As Integer, ByVal Xpt As Autodesk.AutoCAD.Geometry.Point3d, ByVal Thickness As Double, ByVal RMThickness As Double)
        Me.TPoly = TPoly
        Me.VPoly = VPoly
        Me.QDT = QDT
        Me.TstPt = TstPt
        Me.VstPt = VstPt
        Me.TDt = TDt
        Me.VDt = VDt
        Me.Xpt = Xpt
        Me.Thickness = Thickness
        Me.RMThickness = RMThickness
    End Sub
End Class
''' <summary>
''' Has two constructors that fill different subsets: one sets the points and ENcc, the other sets
''' the points and the four angle fields. Fields a constructor does not set keep their default of
''' zero; for example, New DTpt(a, b, 2.5) leaves Angle_min, Angle_max, AngleDT_min and AngleDT_max
''' at 0.
''' </summary>
Public Class DTpt
    Private _min As Autodesk.AutoCAD.Geometry.Point3d
    Public Property min() As Autodesk.AutoCAD.Geometry.Point3d
        Get
            min = _min
        End Get
        Set(ByVal value As Autodesk.AutoCAD.Geometry.Point3d)
            _min = value
        End Set
    End Property

    Private _max As Autodesk.AutoCAD.Geometry.Point3d
    Public Property max() As Autodesk.AutoCAD.Geometry.Point3d
        Get
            max = _max
        End Get
        Set(ByVal value As Autodesk.AutoCAD.Geometry.Point3d)
            _max = value
        End Set
    End Property

    Private _Angle_min As Double
    Public Property Angle_min() As Double
        Get
            Angle_min = _Angle_min
        End Get
        Set(ByVal value As Double)
            _Angle_min = value
        End Set
    End Property

    Private _Angle_max As Double
    Public Property Angle_max() As Double
        Get
            Angle_max = _Angle_max
        End Get
        Set(ByVal value As Double)
            _Angle_max = value
        End Set
    End Property

    ''' <summary>
    ''' Integer, unlike the Double angle fields. A Double converted into it with CInt rounds half to
    ''' even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private _AngleDT_min As Integer
    Public Property AngleDT_min() As Integer
        Get
            AngleDT_min = _AngleDT_min
        End Get
        Set(ByVal value As Integer)
            _AngleDT_min = value
        End Set
    End Property

    Private _AngleDT_max As Integer
    Public Property AngleDT_max() As Integer
        Get
            AngleDT_max = _AngleDT_max
        End Get
        Set(ByVal value As Integer)
            _AngleDT_max = value
        End Set
    End Property
    Private _ENcc As Double
    Public Property ENcc() As Double
        Get
            ENcc = _ENcc
        End Get
        Set(ByVal value As Double)
            _ENcc = value
        End Set
    End Property

    Public Sub New(ByVal min As Autodesk.AutoCAD.Geometry.Point3d, ByVal max As Autodesk.AutoCAD.Geometry.Point3d, ByVal ENcc As Double)
        Me.min = min
        Me.max = max
        Me.ENcc = ENcc
    End Sub

    ''' <summary>
    ''' Leaves ENcc at 0, so code reading ENcc has to know which constructor built the object.
    ''' </summary>
    Public Sub New(ByVal min As Autodesk.AutoCAD.Geometry.Point3d, ByVal max As Autodesk.AutoCAD.Geometry.Point3d, ByVal Angle_min As Double, ByVal Angle_max As Double, ByVal AngleDT_min As Integer, ByVal AngleDT_max As Integer)
        Me.min = min
        Me.max = max
        Me.Angle_min = Angle_min
        Me.Angle_max = Angle_max
        Me.AngleDT_min = AngleDT_min
        Me.AngleDT_max = AngleDT_max

    End Sub

End Class
''' <summary>
''' Groups four DTpt references. The parameterless constructor leaves all four as Nothing, so each
''' must be assigned before any of its members is read.
''' </summary>
Public Class TMpt
    Private _left As DTpt
    Public Property left() As DTpt
        Get
            left = _left
        End Get
        Set(ByVal value As DTpt)
            _left = value
        End Set
    End Property

    Private _right As DTpt
    Public Property right() As DTpt
        Get
            right = _right
        End Get
        Set(ByVal value As DTpt)
            _right = value
        End Set
    End Property

    Private _up As DTpt
    Public Property up() As DTpt
        Get
            up = _up
        End Get
        Set(ByVal value As DTpt)
            _up = value
        End Set
    End Property

    Private _lower As DTpt
    Public Property lower() As DTpt
        Get
            lower = _lower
        End Get
        Set(ByVal value As DTpt)
            _lower = value
        End Set
    End Property

    Public Sub New()

    End Sub
    Public Sub New(ByVal left As DTpt, ByVal right As DTpt, ByVal up As DTpt, ByVal lower As DTpt)
        Me.left = left
        Me.right = right
        Me.up = up
        Me.lower = lower
    End Sub
End Class
''' <summary>
''' Bundles a TWOsmpoly, a DTpt, three integers and a Double. ENcc here is a separate field from
''' DTpt.ENcc and is not synchronized with it.
''' </summary>
Public Class TMop
    Private _poly As TWOsmpoly
    Public Property poly() As TWOsmpoly
        Get
            poly = _poly
        End Get
        Set(ByVal value As TWOsmpoly)
            _poly = value
        End Set
    End Property

    Private _DTpt As DTpt
    Public Property DTpt() As DTpt
        Get
            DTpt = _DTpt
        End Get
        Set(ByVal value As DTpt)
            _DTpt = value
        End Set
    End Property

    Private _ST As Integer
    Public Property ST() As Integer
        Get
            ST = _ST
        End Get
        Set(ByVal value As Integer)
            _ST = value
        End Set
    End Property


    Private _EN As Integer
    Public Property EN() As Integer
        Get
            EN = _EN
        End Get
        Set(ByVal value As Integer)
            _EN = value
        End Set
    End Property

    Private _SP As Integer
    Public Property SP() As Integer
        Get
            SP = _SP
        End Get
        Set(ByVal value As Integer)
            _SP = value
        End Set
    End Property

    Private _ENcc As Double
    Public Property ENcc() As Double
        Get
            ENcc = _ENcc
        End Get
        Set(ByVal value As Double)
            _ENcc = value
        End Set
    End Property
    ''' <summary>
    ''' Stores the TWOsmpoly and DTpt references as given. The integers are not checked against each
    ''' other, so no ordering between ST and EN is enforced here.
    ''' </summary>
    Public Sub New(ByVal poly As TWOsmpoly, ByVal DTpt As DTpt, ByVal ST As Integer, ByVal EN As Integer, ByVal SP As Integer, ByVal ENcc As Double)
        Me.poly = poly
        Me.DTpt = DTpt
        Me.ST = ST
        Me.EN = EN
        Me.SP = SP
        Me.ENcc = ENcc
    End Sub

End Class
''' <summary>
''' Holds three Doubles. min and max are stored as given, so min may exceed max unless callers
''' ensure otherwise.
''' </summary>
Public Class PCline
    Private _D As Double
    Public Property D() As Double
        Get
            D = _D
        End Get
        Set(ByVal value As Double)
            _D = value
        End Set
    End Property

    Private _min As Double
    Public Property min() As Double
        Get
            min = _min
        End Get
        Set(ByVal value As Double)
            _min = value
        End Set
    End Property
    Private _max As Double
    Public Property max() As Double
        Get
            max = _max
        End Get
        Set(ByVal value As Double)
            _max = value
        End Set
    End Property

    Public Sub New(ByVal D As Double, ByVal min As Double, ByVal max As Double)
        Me.D = D
        Me.min = min
        Me.max = max
    End Sub
End Class
