' Holds the shared state of the Cabinet class: two events, Integer color fields, Point3d and
' Double geometry values, Boolean and Double option flags, text strings, and many lists of points,
' Doubles, nested point groups, DEEP and WireHole items. The class is declared Partial, so every
' field here belongs to the one Cabinet type and any part of the class reads and writes it
' directly, with nothing here guarding or ordering that access. The acadApp alias is needed
' because both the AutoCAD ApplicationServices and System.Windows.Forms namespaces are imported,
' and each has an Application type. The Exception alias means that in this file an unqualified
' Exception is the AutoCAD runtime exception, not System.Exception.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.Colors


Imports System.Windows.Forms
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application


Imports Exception = Autodesk.AutoCAD.Runtime.Exception
Imports acTransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager

Namespace SoftKey

    Partial Public Class Cabinet

        ''' <summary>
        ''' These events can be raised only with RaiseEvent from inside Cabinet. Outside code can
        ''' only subscribe, through AddHandler or a WithEvents variable. When no handler is
        ''' attached, RaiseEvent does nothing.
        ''' </summary>
        Public Event ProgressChanged As ProgressChangedEventHandler
        Public Event TaskCompleted As TaskCompletedEventHandler
        '下面是柜体
        Public LastErr1%
        ''' <summary>
        ''' KeyPath is a private String with no initializer, so it is Nothing until assigned, and
        ''' calling a String method on it before then throws.
        ''' </summary>
        Private KeyPath As String


        ''' <summary>
        ''' The New clause builds a separate CabinetDefaults for each Cabinet when the object is
        ''' constructed, so _defaults is never Nothing at the start and no two cabinets share it.
        ''' </summary>
        Private _defaults As New CabinetDefaults

        ''' <summary>
        ''' The % type character declares these color fields as Integer. Like every numeric field
        ''' here without an initializer, they are 0 until something assigns them.
        ''' </summary>
        Public acColor_JG%
        Public acColor_PC%
        Public acColor_PC_fan%

        Public acColor_HK%
        Public acColor_KKK%
        Public acColor_DB%

        Public acColor_JD%
        Public acColor_BZWZ%
        Public acColor_BZX%
        Public acColor_CCJX%

        Public acColor_BQ%
        Public Label_Color%

        ''' <summary>
        ''' In a declaration with several names, one As clause covers them all, so each of these
        ''' seven is a Point3d. Point3d is a structure, so an unset point is (0,0,0), not Nothing.
        ''' </summary>
        Public leftstartPoint, rightstartPoint, lowerstartPoint, upperstartPoint, transversestartPoint, VerticalstartPoint, BackboardPoint As Point3d
        ''' <summary>
        ''' minBOX1 and maxBOX1 are Double, while the next line declares minBOX2 and maxBOX2 as
        ''' Point3d. Despite the matching names, they cannot be assigned to each other.
        ''' </summary>
        Public minBOX1, maxBOX1 As Double
        Public minBOX2, maxBOX2 As Point3d


        ''限制扣碗最后值
        Public Tbox2end As Double
        Public Vbox2end As Double

        Public maxBOX_Y As Double
        Public minBOX_Y As Double
        Public maxLeftboxY As Double

        Public CACO_D As Double
        Public CACO_U As Double
        Public CACO_R As Double
        Public CACO_L As Double

        Public TCACO As Double
        Public VCACO As Double
        Public Area As Double

        Public valueL As Double
        Public valueR As Double
        Public valueU As Double
        Public valueD As Double

        Public width1 As Double
        Public height1 As Double

        Public width As Double
        Public height As Double

        Public layerName1 As String
        Public layerName2 As String
        Public layerName3 As String
        Public layerName4 As String

        Public BaseOffset As Double
        Public CurrentOffset As Double

        Public Thickness As Double

        Public F6checkbox1 As Boolean
        Public hole_round As String
        Public hole_square As String

        Public maxwidth As Double
        Public maxheight As Double
        Public Buckle1B As Double
        '上下扣
        Public Buckle1J As Double
        '左右扣
        Public Buckle2B As Double
        '上下扣
        Public Buckle2J As Double
        ' 左右扣

        Public Buckle As New List(Of List(Of Tuple(Of Point2d, Double)))

        ''' <summary>
        ''' Buckle1J_direction and Buckle2J_direction are Strings with no initializer, so they are
        ''' Nothing until set. Code must assign them before calling String members on them.
        ''' </summary>
        Public Buckle1J_direction As String
        '上下扣

        Public Buckle2J_direction As String
        ' 左右扣

        Private _filePath As String

        Public sideL As Double
        Public sideR As Double
        Public sideU As Double
        Public sideD As Double
        Public Lsaid As Double
        Public Rsaid As Double
        Public Usaid As Double
        Public Dsaid As Double

        Public Tsaid_shang As Double
        Public Tsaid_xia As Double

        Public Vsaid_shang As Double
        Public Vsaid_xia As Double

        Public Psaid_X As Double
        Public Psaid_Y As Double

        ''立扣

        '柜体偏移立扣XY值
        Public STsaid_X_L As Double
        Public STsaid_Y_L As Double

        '柜体偏移立扣XY值
        Public STsaid_X_R As Double
        Public STsaid_Y_R As Double

        '柜体偏移立扣XY值
        Public STsaid_X_U As Double
        Public STsaid_Y_U As Double

        '柜体偏移立扣XY值
        Public STsaid_X_D As Double
        Public STsaid_Y_D As Double
        ''横扣
        Public Buckle1_Width_reserve As Double
        Public Buckle1_kle_reserve As Double

        Public Buckle1_H As Double
        Public Buckle1_kong As Double
        Public Buckle1_Width As Double
        ''竖扣
        Public Buckle2_Width_reserve As Double
        Public Buckle2_length_reserve As Double
        Public Buckle2_kle_reserve As Double

        Public Buckle2_H As Double
        Public Buckle2_kong As Double
        Public Buckle2_Width As Double

        Public valueT_y As Double
        Public valueV_y As Double

        Public LUvalueY As Double
        Public TUvalueY As Double

        Public DvalueY As Double

        Public hole_D As Double
        Public hole_spacing As Double
        Public hole_spacing_B As Double

        Public holestart_X As Double
        Public holestart_Y As Double

        ''' <summary>
        ''' The explicit = False only repeats the Boolean default, so these flags start cleared for
        ''' every new Cabinet either way.
        ''' </summary>
        Public F2checkbox1 As Boolean = False
        Public F2checkbox2 As Boolean = False
        Public F2checkbox3 As Boolean = False

        ''' <summary>
        ''' F2textbox3 and F2textbox7 are Double, not String, so they hold numbers, and a text value
        ''' must be converted before it is stored here.
        ''' </summary>
        Public F2textbox3 As Double
        Public F2textbox7 As Double

        Public F2checkbox4 As Boolean = False
        Public F2checkbox5 As Boolean = False
        Public F2checkbox6 As Boolean = False
        Public F2checkbox7 As Boolean = False
        Public F2checkbox8 As Boolean = False
        Public F2checkbox15 As Boolean = False

        Public Material201 As Boolean = False
        Public Material304 As Boolean = False
        Public F3checkbox1 As Boolean = False
        Public F3checkbox2 As Boolean = False
        Public F3checkbox3 As Boolean = False
        Public F3checkbox4 As Boolean = False

        Public F3checkbox7 As Boolean = False
        Public F3checkbox8 As Boolean = False
        Public F3checkbox9 As Boolean = False
        Public F3checkbox10 As Boolean = False
        Public F3checkbox11 As Boolean = False
        Public F3checkbox12 As Boolean = False
        Public Dash As Boolean = False

        Public F2checkbox10 As Boolean = False
        Public F2checkbox11 As Boolean = False
        Public F2checkbox12 As Boolean = False

        ''' <summary>
        ''' F4textbox4 is also a Double, and it starts at 0 until set.
        ''' </summary>
        Public F4textbox4 As Double
        Public F4checkbox1 As Boolean = False
        Public F4checkbox2 As Boolean = False

        Public GetLabel_Text As Boolean = False
        Public GetLabel1_Text As Boolean = False

        Public Label_Text As String
        Public Label_Value As Double
        Public Label_TextH As Double
        Public Label_TextH1 As Double
        Public Label_Text_X As Double
        Public Label_Text_Y As Double
        Public TextH As String

        Public Text1 As String
        Public Text2 As String
        Public Text3 As String
        Public Text4 As String
        Public Text5 As String
        Public Text6 As String

        Public Text7 As String
        Public Text8 As String
        Public Text9 As String
        Public Text10 As String
        Public Text11 As String
        Public Text12 As String
        Public Text13 As String
        Public time As Boolean = False
        Public GetArea As Boolean = False
        Public ShowMaterial As Boolean = False
        Public GetLabel As Boolean = False

        ''' <summary>
        ''' Because of the New clause, T_points and the other point lists here start as empty lists,
        ''' so Add and Count work at once without a Nothing check.
        ''' </summary>
        Public T_points As New List(Of Point3d)
        Public V_points As New List(Of Point3d)

        Public right_points As New List(Of Point3d)
        Public left_points As New List(Of Point3d)
        Public lower_points As New List(Of Point3d)
        Public up_points As New List(Of Point3d)


        Public T_maxX As Point3d
        Public T_minX As Point3d
        Public T_maxY As Point3d
        Public T_minY As Point3d

        Public V_maxY As Point3d
        Public V_minY As Point3d
        Public V_maxX As Point3d
        Public V_minX As Point3d
        Public up_maxY As Point3d
        Public up_minY As Point3d
        Public up_maxX As Point3d
        Public up_minX As Point3d

        Public left_maxY As Point3d
        Public left_minY As Point3d
        Public left_maxX As Point3d
        Public left_minX As Point3d

        Public right_maxY As Point3d
        Public right_minY As Point3d
        Public right_maxX As Point3d
        Public right_minX As Point3d

        Public lower_minY As Point3d
        Public lower_maxY As Point3d
        Public lower_minX As Point3d
        Public lower_maxX As Point3d

        ''' <summary>
        ''' These and1 and and2 lists have no New clause, unlike the kakoukong lists, so each is
        ''' Nothing until a whole list is assigned to it. Calling Add or Count on one first throws a
        ''' NullReferenceException.
        ''' </summary>
        Public T_and1_left As List(Of Double)
        Public T_and1_right As List(Of Double)
        Public T_and1_V As List(Of Double)

        Public V_and1_UP As List(Of Double)
        Public V_and1_LOWER As List(Of Double)
        Public V_and1_T As List(Of Double)

        Public T_and2_left As List(Of Double)
        Public T_and2_right As List(Of Double)
        Public T_and2_V As List(Of Double)

        Public V_and2_UP As List(Of Double)
        Public V_and2_LOWER As List(Of Double)
        Public V_and2_T As List(Of Double)

        Public UP_and1_Left As List(Of Double)
        Public UP_and1_right As List(Of Double)

        Public Lower_and1_Left As List(Of Double)
        Public Lower_and1_right As List(Of Double)

        Public UP_and2_Left As List(Of Double)
        Public UP_and2_right As List(Of Double)

        Public Lower_and2_Left As List(Of Double)
        Public Lower_and2_right As List(Of Double)

        Public left_kakoukong_up As New List(Of Double)
        Public left_kakoukong_lower As New List(Of Double)

        Public right_kakoukong_up As New List(Of Double)
        Public right_kakoukong_lower As New List(Of Double)

        Public up_kakoukong_left As New List(Of Double)
        Public up_kakoukong_right As New List(Of Double)

        Public lower_kakoukong_left As New List(Of Double)
        Public lower_kakoukong_right As New List(Of Double)

        Public T_kakoukong_UP_UP As New List(Of Double)
        Public T_kakoukong_UP_LOWER As New List(Of Double)

        Public T_kakoukong_LOWER_UP As New List(Of Double)
        Public T_kakoukong_LOWER_LOWER As New List(Of Double)

        Public V_kakoukong_left_UP As New List(Of Double)
        Public V_kakoukong_left_LOWER As New List(Of Double)
        Public V_kakoukong_right_UP As New List(Of Double)
        Public V_kakoukong_right_LOWER As New List(Of Double)

        ''' <summary>
        ''' The buckle data fields also have no New, so each is Nothing until assigned. Each holds a
        ''' list of groups, and each group is a list of Point2d values paired with a Double.
        ''' Buckle1WH and Buckle2WH are single Doubles stored beside them.
        ''' </summary>
        Public Buckle1Data As List(Of List(Of Tuple(Of Point2d, Double)))
        Public Buckle1Data_Mirrored As List(Of List(Of Tuple(Of Point2d, Double)))
        Public LOWER_Buckle1Data As List(Of List(Of Tuple(Of Point2d, Double)))
        Public LOWER_Buckle1Data_Mirrored As List(Of List(Of Tuple(Of Point2d, Double)))
        Public Buckle1WH As Double
        Public Buckle2Data As List(Of List(Of Tuple(Of Point2d, Double)))
        Public Buckle2Data_Mirrored As List(Of List(Of Tuple(Of Point2d, Double)))
        Public LOWER_Buckle2Data As List(Of List(Of Tuple(Of Point2d, Double)))
        Public LOWER_Buckle2Data_Mirrored As List(Of List(Of Tuple(Of Point2d, Double)))
        Public Buckle2WH As Double


        ''' <summary>
        ''' The T and V IN and ON lists are Private, so only code inside Cabinet can reach them.
        ''' Their matching _number counts are Public Doubles, which can hold fractional values if
        ''' one is assigned.
        ''' </summary>
        Private TBuckle1INList As New List(Of Double)
        Private TBuckle1ONList As New List(Of Double)
        Private TBuckle1ONList_V As New List(Of Double)
        Public TBuckle1_number As Double

        Public TBuckle1BB As Double

        Private TBuckle2INList As New List(Of Double)
        Private TBuckle2ONList As New List(Of Double)
        Private TBuckle2ONList_V As New List(Of Double)
        Public TBuckle2_number As Double
        Public TBuckle2BB As Double


        Private VBuckle1INList As New List(Of Double)
        Private VBuckle1ONList As New List(Of Double)
        Private VBuckle1ONList_T As New List(Of Double)
        Public VBuckle1_number As Double
        Public VBuckle1BB As Double

        Private VBuckle2INList As New List(Of Double)
        Private VBuckle2ONList As New List(Of Double)
        Private VBuckle2ONList_T As New List(Of Double)
        Public VBuckle2_number As Double
        Public VBuckle2BB As Double

        Public UPBuckle1_number As Double
        Public UPBuckle1BB As Double
        ''' <summary>
        ''' The UP and Lo IN and ON lists are Public, unlike the T and V ones, so code outside the
        ''' class can read, fill or replace them.
        ''' </summary>
        Public UPBuckle1INList As New List(Of Double)
        Public UPBuckle1ONList As New List(Of Double)


        Public LoBuckle1_number As Double
        Public LoBuckle1BB As Double

        Public LoBuckle1INList As New List(Of Double)
        Public LoBuckle1ONList As New List(Of Double)


        Public UPBuckle2_number As Double
        Public UPBuckle2BB As Double
        Public UPBuckle2INList As New List(Of Double)
        Public UPBuckle2ONList As New List(Of Double)


        Public LoBuckle2_number As Double
        Public LoBuckle2BB As Double
        Public LoBuckle2INList As New List(Of Double)
        Public LoBuckle2ONList As New List(Of Double)
        Public valueRCha As Double
        Public textstart_X As Double
        Public textstart_Y As Double
        ''' <summary>
        ''' TEXTminPt and TEXTmaxPt are Point3d structures, so they read as the origin until set.
        ''' </summary>
        Public TEXTminPt As Point3d
        Public TEXTmaxPt As Point3d
        Public Getthening As Double

        Public lengthening As Double
        ''' <summary>
        ''' Onethening, Twothening and JD_thening are Boolean flags, while Getthening and
        ''' lengthening just above them are Doubles. The fields look alike by name but differ in
        ''' type.
        ''' </summary>
        Public Onethening As Boolean = False
        Public Twothening As Boolean = False
        Public JD_thening As Boolean = False


        Public Tbias As Double
        Public Vbias As Double
        Public F1checkbox1 As Boolean = False

        Public KaWei1 As Double
        Public KaWei2 As Double


        Public F2checkbox13 As Boolean = False
        Public F2checkbox14 As Boolean = False

        Public leftboard As Double
        Public rightboard As Double
        Public upboard As Double
        Public lowerboard As Double


        ''' <summary>
        ''' F6TextBox27 is a Double, not a text value.
        ''' </summary>
        Public F6TextBox27 As Double


        Public HDPClENGTH As Double
        Public ALLPClength As Double
        ''' <summary>
        ''' One As clause makes both L_R_staX and L_R_staY Double.
        ''' </summary>
        Public L_R_staX, L_R_staY As Double

        ''' <summary>
        ''' Each DEEP list is created empty for every Cabinet instance, so two cabinets never share
        ''' entries.
        ''' </summary>
        Public T_DEEP As New List(Of DEEP)
        Public V_DEEP As New List(Of DEEP)
        Public left_DEEP As New List(Of DEEP)
        Public right_DEEP As New List(Of DEEP)
        Public up_DEEP As New List(Of DEEP)
        Public lower_DEEP As New List(Of DEEP)

        ''' <summary>
        ''' WireHole is named by its full obmelia.PrileNor path because that namespace is not
        ''' imported here. All six WireHole lists start empty.
        ''' </summary>
        Public left_WireHole As New List(Of obmelia.PrileNor.WireHole)
        Public right_WireHole As New List(Of obmelia.PrileNor.WireHole)

        Public V_WireHole As New List(Of obmelia.PrileNor.WireHole)
        Public up_WireHole As New List(Of obmelia.PrileNor.WireHole)
        Public lower_WireHole As New List(Of obmelia.PrileNor.WireHole)
        Public T_WireHole As New List(Of obmelia.PrileNor.WireHole)


        ''' <summary>
        ''' Buckle3 is a Boolean and is a different field from the nested-list Buckle field, despite
        ''' the similar name.
        ''' </summary>
        Public Buckle3 As Boolean = False
        Public T_Hole As New List(Of Double)
        Public V_Hole As New List(Of Double)

        Public F5Checkbox3 As Boolean = False


        ''' <summary>
        ''' Config is built by the New clause at construction, so each Cabinet gets its own GETvalue
        ''' instance, and it is not Nothing at the start.
        ''' </summary>
        Public Config As New GETvalue
        ''' <summary>
        ''' zuoyouyitiY1 and zuoyouyitiY2 are Doubles that read 0 until assigned.
        ''' </summary>
        Public zuoyouyitiY1 As Double
        Public zuoyouyitiY2 As Double
    End Class


End Namespace
