' Defines AutoCAD commands jmk, jmk1, jmk2 and jmk3. Each one checks for the hardware key, sets
' the shared along field and then calls getpolyortext. jmk reads the mode from the Page18/Along
' setting, and the numbered commands fix it at 1, 2 or 3. The public fields hold options that the
' rest of the partial class shares.
Imports valrirel.Sheet_Metal
Imports obmelia.Common
Imports System.Math
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports dalbeno.ACHelpers
Imports HdRouting.SoftKey

Partial Public Class route_open
    Dim KeyPath As String
    ''' <summary>
    ''' All four commands use this one instance for the key check, and each passes KeyPath with it.
    ''' </summary>
    Dim _softKey As New EpromDevice
    Public Sheet_Metal As New valrirel.Sheet_Metal
    Public along As String
    Public ArcSpacing As Point3d
    Public InRoute As Boolean '实体连接
    Public OutRo As Boolean
    Public EXarc As Boolean
    Public EXvalue As Double
    Public Num As String  '记录两个转角之间的管段数量，供给6140和6130使用
    Public Numst As String  '记录两个转角之间的管段数量, string类，供给2671使用
    Public NumberHeight As Double  '记录两个转角之间的管段数量,供展开算料标记使用
    Public CTcolor As Integer  '记录点的颜色
    Public InHoleBend As Boolean '记录是否有坏变
    Public Join As Boolean  '记录标注是否保留
    Public JoinPC As Boolean  '记录折弯区域填充颜色是否保留

    '定义折弯 弯头
    Public ValueReader As New GETvalue
    Public CornerNeighbor As Boolean

    '定义圆弧
    Public CIRsegmentation As Integer '记录圆弧类型：0：中间分段；1：每间隔15°分段；2：弦长分段
    Public CIRbend As Boolean  '记录圆弧段是否折弯
    Public CIRbend_Section As Integer
    Public Rendering As Boolean '记录是否执行连续弯头
    Public LenAndSet As Integer '记录 水平与竖直管段的设置模式：0--局间距；1--总标高
    Public ArcLenght As Double '记录圆弧长度


    '------------------------------------------计算弧长或者弯曲边缘线-------------------
    <CommandMethod("jmk")>
    Public Sub SetAlongFromPrompt()
        ' A nonzero result from FindD8 shows the error and closes the Forms application. Exit Sub
        ' then stops the command before it reaches the route step.
        If _softKey.FindD8(0, "YOUR_DONGLE_KEY_CODE", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        AlongFromSettings()
    End Sub

    ''' <summary>What jmk does behind the key check: the edge mode from the settings, then the route.</summary>
    Public Sub AlongFromSettings()
        ' The setting is compared as text, so only the exact strings "1", "2" and "3" match a
        ' branch.
        Dim string18 As String = ValueReader.GETstring("Page18", "", "Along")

        If string18 = "1" Then '记录 方向判断柄、短边、长边，1--短边，2为长边
            ' along is a String, so the integer 1 is stored as "1". Any other setting skips every
            ' branch and leaves along with whatever value it already had.
            along = 1

        ElseIf string18 = "2" Then
            along = 2
        ElseIf string18 = "3" Then
            along = 3
        End If

        ' getpolyortext runs even when no branch matched.
        Call getpolyortext()

    End Sub

    <CommandMethod("jmk1")>
    Public Sub SetAlongOne()
        If _softKey.FindD8(0, "YOUR_DONGLE_KEY_CODE", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If

        ' This skips the settings lookup and always uses mode 1, whatever Page18 holds.
        along = 1

        Call getpolyortext()

    End Sub

    <CommandMethod("jmk2")>
    Public Sub SetAlongTwo()
        If _softKey.FindD8(0, "YOUR_DONGLE_KEY_CODE", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If

        along = 2

        Call getpolyortext()

    End Sub

    <CommandMethod("jmk3")>
    Public Sub SetAlongThree()
        If _softKey.FindD8(0, "YOUR_DONGLE_KEY_CODE", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If

        ' As in jmk2, the value is stored as the text "3".
        along = 3

        Call getpolyortext()

    End Sub


End Class
