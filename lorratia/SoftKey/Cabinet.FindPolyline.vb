' Implements the AutoCAD command "bk", which turns a selection of rectangle polylines into cabinet
' panel drawings. It checks the lock and the profile files, then picks the two largest polylines
' by bounding-box area as the outer and inner outlines and treats every other selected polyline as
' a panel. Where each panel meets the inner outline and the other panels is recorded in
' class-level offset lists and flags. The wall, backboard, transverse and vertical drawing
' routines then read those fields, so each list must be cleared and filled before the routine that
' uses it is called. All entities are created in one transaction that is committed only when the
' whole run succeeds.
Option Explicit On

Imports System
Imports System.Math
Imports System.IO.Path
Imports System.Security.Cryptography
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports System.IO
Imports lorratia.SoftKey
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports System.Linq
Namespace SoftKey
Partial Public Class Cabinet
    ''' <summary>
    ''' Registers the method as the command typed as bk in the active drawing.
    ''' </summary>
    <CommandMethod("bk")>
    Public Sub FindPolyline()
        ' A nonzero result from FindD8 stops the command before anything is read or drawn.
        If _defaults.FindD8(0, "YOUR_DONGLE_KEY", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Application.Exit only asks the Windows Forms message loops to close and then
            ' returns, so Exit Sub is still needed to leave this method.
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        '设置好各种颜色
        callacColor()
        ' Setting both direction flags here means the later "= False" checks take the unmirrored
        ' branches, so each normal profile file lands in its normal field.
        If F2checkbox7 = True Then
            Buckle1J_direction = CStr(False)
            Buckle2J_direction = CStr(False)
        End If
        ' The _A wall routines are chosen by F5Checkbox3 further down, and F2checkbox10 is
        ' switched off whenever they are.
        If F5Checkbox3 = True Then
            F2checkbox10 = False
        End If
        ' These totals persist on the class between runs, so they are reset here. Label_Value is
        ' incremented once per panel, so the first panel gets the number 1.
        Area = 0
        Label_Value = 0
        TUvalueY = 0
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        ' Every profile file below is resolved relative to the folder that holds the running
        ' assembly.
        Dim Mydir As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' If neither buckle-1 nor buckle-2 placement is chosen, buckle 1 is made the default.
        If F3checkbox10 = False And F3checkbox9 = False Then
            F3checkbox9 = True
        End If
        ' The same defaulting applies to the second group: F3checkbox11 is turned on when it,
        ' F3checkbox12 and Buckle3 are all off.
        If F3checkbox11 = False And F3checkbox12 = False And Buckle3 = False Then
            F3checkbox11 = True
        End If
        '检测截面数据是否完整
        Dim Cunzai As Double = 0
        ' Each check only records a miss and writes a message, so one run reports every missing
        ' file before the return below.
        If File.Exists(System.IO.Path.Combine(Mydir, "left\Public\left.HDs")) = False Then
            ed.WriteMessage(vbLf & "未设置左截面")
            Cunzai = 1
        End If
        If File.Exists(System.IO.Path.Combine(Mydir, "right\Public\right.HDs")) = False Then
            ed.WriteMessage(vbLf & "未设置右截面")
            Cunzai = 1
        End If
        If File.Exists(System.IO.Path.Combine(Mydir, "upper\Public\upper.HDs")) = False Then
            ed.WriteMessage(vbLf & "未设置上截面")
            Cunzai = 1
        End If
        If File.Exists(System.IO.Path.Combine(Mydir, "lower\Public\lower.HDs")) = False Then
            ed.WriteMessage(vbLf & "未设置下截面")
            Cunzai = 1
        End If
        If File.Exists(System.IO.Path.Combine(Mydir, "transverse\Public\transverse.HDs")) = False Then
            ed.WriteMessage(vbLf & "未设置横板截面")
            Cunzai = 1
        End If
        If File.Exists(System.IO.Path.Combine(Mydir, "Vertical\Public\Vertical.HDs")) = False Then
            ed.WriteMessage(vbLf & "未设置纵板截面")
            Cunzai = 1
        End If
        ' Buckle1.HDs is the only buckle file checked here. The other buckle files are read later
        ' only when their checkbox conditions hold.
        If File.Exists(System.IO.Path.Combine(Mydir, "Buckle\Buckle1\Buckle1.HDs")) = False Then
            ed.WriteMessage(vbLf & "未设置卡扣")
            Cunzai = 1
        End If
        '文件不完整返回
        If Cunzai = 1 Then
            Return
        End If
        ' Every Exit Sub or Return inside this block disposes the transaction without a commit,
        ' which discards anything created so far.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Model space is opened for write because the panel labels are appended to it directly
            ' in this method.
            Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            CallBZ(tr)
            ' The form is declared outside the Try so that the Catch can close it if an error
            ' happens after it is shown.
            Dim Form As ProForm1 = Nothing

            Try
                Dim pso As New PromptSelectionOptions()
                pso.MessageForAdding = "请选择图形 "
                Dim psr As PromptSelectionResult = ed.GetSelection(pso)
                ' A cancelled or failed selection ends the command with nothing drawn.
                If psr.Status <> PromptStatus.OK Then
                    ed.WriteMessage(vbLf & "无法找到矩形")
                    Exit Sub
                End If
                Dim sset As SelectionSet = psr.Value
                Dim largestPolyline As Polyline = Nothing
                Dim secondLargestPolyline As Polyline = Nothing
                Dim largestArea As Double = 0
                Dim secondLargestArea As Double = 0

                ' One pass keeps the two largest polylines, measured by bounding-box area rather
                ' than true polyline area, and ignores other entity types. For areas 100, 400 and
                ' 250 in that order, 400 demotes 100 to second place, and 250 then replaces 100 as
                ' second.
                For Each objID As ObjectId In sset.GetObjectIds()
                    Dim obj As Entity = CType(tr.GetObject(objID, OpenMode.ForRead), Entity)
                    If TypeOf obj Is Polyline Then
                        Dim pline As Polyline = TryCast(obj, Polyline)
                        Dim width As Double = pline.GeometricExtents.MaxPoint.X - pline.GeometricExtents.MinPoint.X
                        Dim height As Double = pline.GeometricExtents.MaxPoint.Y - pline.GeometricExtents.MinPoint.Y
                        Dim rectArea As Double = width * height

                        ' The first polyline always becomes the largest. A later one that beats it
                        ' pushes the old largest down to second place. An area equal to the
                        ' largest falls through to the second-place test.
                        If largestPolyline Is Nothing OrElse rectArea > largestArea Then
                            secondLargestPolyline = largestPolyline
                            secondLargestArea = largestArea
                            largestPolyline = pline
                            largestArea = rectArea
                        ElseIf secondLargestPolyline Is Nothing OrElse rectArea > secondLargestArea Then
                            secondLargestPolyline = pline
                            secondLargestArea = rectArea
                        End If
                    End If
                Next

                ' At least two polylines are required, because the inner outline supplies the
                ' origin and edges for every later offset.
                If largestPolyline Is Nothing OrElse secondLargestPolyline Is Nothing Then
                    ed.WriteMessage(vbLf & "无法找到图形." & vbLf)
                    Exit Sub
                End If

                ' Each lock query below must return a nonzero value. The first three fail
                ' silently, and getfirstH shows a message before stopping.
                Dim Dogtime As Double = mytest(5, 3, KeyPath)
                If Dogtime = 0 Then Exit Sub
                Dim Dogtime1 As Double = mytest1(5, 3, KeyPath)
                If Dogtime1 = 0 Then Exit Sub
                Dim Dogtime2 As Double = mytest2(5, 3, 5, 6, KeyPath)
                If Dogtime2 = 0 Then Exit Sub
                Dim first As Double = getfirstH(5, 2, 3, 8, 9, 2, KeyPath)
                If first = 0 Then
                    MsgBox("加密狗未更新")
                    Exit Sub
                End If
                ' Each value pairs the matching edges of the two outlines: left and bottom pass
                ' the inner edge first, right and top pass the outer edge first. width1 and
                ' height1 pair the outer outline's own opposite edges.
                valueL = mytest(secondLargestPolyline.GeometricExtents.MinPoint.X, largestPolyline.GeometricExtents.MinPoint.X, KeyPath)
                valueR = mytest(largestPolyline.GeometricExtents.MaxPoint.X, secondLargestPolyline.GeometricExtents.MaxPoint.X, KeyPath)
                valueU = mytest(largestPolyline.GeometricExtents.MaxPoint.Y, secondLargestPolyline.GeometricExtents.MaxPoint.Y, KeyPath)
                valueD = mytest(secondLargestPolyline.GeometricExtents.MinPoint.Y, largestPolyline.GeometricExtents.MinPoint.Y, KeyPath)
                width1 = mytest(largestPolyline.GeometricExtents.MaxPoint.X, largestPolyline.GeometricExtents.MinPoint.X, KeyPath)
                height1 = mytest(largestPolyline.GeometricExtents.MaxPoint.Y, largestPolyline.GeometricExtents.MinPoint.Y, KeyPath)

                Dim polylines2 As New List(Of Polyline)
                ' The inner outline's edges serve two purposes. sideL and sideD are the origin for
                ' all hole offsets. All four are compared with panel edges using the tolerance
                ' valueRCha.
                sideL = secondLargestPolyline.GeometricExtents.MinPoint.X
                sideR = secondLargestPolyline.GeometricExtents.MaxPoint.X
                sideU = secondLargestPolyline.GeometricExtents.MaxPoint.Y
                sideD = secondLargestPolyline.GeometricExtents.MinPoint.Y
                Tbox2end = 0.0
                Vbox2end = 0.0
                ' Cancelling the point prompt returns with nothing committed.
                Dim ppo2 As New PromptPointOptions(vbLf & "请选择放置位置: " & vbLf)
                Dim centerpoint As PromptPointResult = ed.GetPoint(ppo2)
                If centerpoint.Status <> PromptStatus.OK Then Return
                Dim centerpoint1 As Point3d = centerpoint.Value
                ' The start point lies half of height1 above the picked point. For example,
                ' picking (0,0) with height1 = 600 gives (0,300).
                leftstartPoint = New Point3d(centerpoint1.X, centerpoint1.Y + height1 / 2, centerpoint1.Z)
                Form = New ProForm1()
                Form.Show()
                ' The command runs on the UI thread, so DoEvents lets the progress form repaint
                ' between steps. The panel list is still empty here, so this stage uses n = 0.
                Form.Cir1.Progress = 100 - polylines2.Count - (100 - polylines2.Count) / 6 * 6
                System.Windows.Forms.Application.DoEvents()
                ' Every polyline other than the two outlines is a panel. The outlines are excluded
                ' by ObjectId, not by size.
                For Each objID As ObjectId In sset.GetObjectIds()
                    Dim obj As Entity = CType(tr.GetObject(objID, OpenMode.ForRead), Entity)
                    If TypeOf obj Is Polyline Then

                        Dim polylines As Polyline = TryCast(obj, Polyline)
                        If polylines.ObjectId <> largestPolyline.ObjectId AndAlso polylines.ObjectId <> secondLargestPolyline.ObjectId Then
                            polylines2.Add(polylines)
                        End If
                    End If
                Next
                ' maxwidth collects the longest horizontal panel and maxheight the tallest
                ' vertical one. A square panel (width = height) counts toward neither. Both values
                ' set the row positions at the transverse start point.
                maxwidth = 0.0
                maxheight = 0.0
                For Each poly As Polyline In polylines2
                    width = mytest(poly.GeometricExtents.MaxPoint.X, poly.GeometricExtents.MinPoint.X, KeyPath)
                    height = mytest(poly.GeometricExtents.MaxPoint.Y, poly.GeometricExtents.MinPoint.Y, KeyPath)
                    ' 如果 height 大于 width 并且 height 大于 maxheight，则更新 maxheight
                    If width < height AndAlso height > maxheight Then
                        maxheight = height
                    End If
                    ' 如果 width 大于 height 并且 width 大于 maxwidth，则更新 maxwidth
                    If width > height AndAlso width > maxwidth Then
                        maxwidth = width
                    End If
                Next

                ' obj1 is a separate Cabinet used only as a file reader: FilePath is set, then
                ' GETBuckle loads that file. This order must be kept for each file.
                Dim obj1 As New Cabinet
                ' 创建用于存储数据的列表
                Dim dataList As New List(Of Tuple(Of Point2d, Double))
                ' In the unmirrored case each file goes to its own field. The true case at the
                ' next buckle-1 block swaps normal and mirrored, so in both cases KaWei1 is
                ' derived from the contents of Buckle1.HDs.
                If Buckle1J_direction = False Then
                    If F3checkbox9 = True Or F3checkbox11 = True Or F2checkbox11 = True Then
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle1\Buckle1.HDs")
                        Buckle1Data = obj1.GETBuckle()
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle1\Buckle1_Mirrored.HDs")
                        Buckle1Data_Mirrored = obj1.GETBuckle
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle1\LOWER_Buckle1.HDs")
                        LOWER_Buckle1Data = obj1.GETBuckle()
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle1\LOWER_Buckle1_Mirrored.HDs")
                        LOWER_Buckle1Data_Mirrored = obj1.GETBuckle
                        ' 从卡扣的数据里面找到偏移位置的数据
                        dataList = Buckle1Data(0)
                        ' 确保列表至少有两个数据点
                        If dataList.Count >= 2 Then
                            Dim point1 As Point2d = dataList(0).Item1
                            Dim point2 As Point2d = dataList(1).Item1
                            Dim point_End As Point2d = dataList(dataList.Count - 1).Item1
                            Dim point_End_pre As Point2d = dataList(dataList.Count - 2).Item1
                            ' When the first and last X are equal, none of the four cases matches
                            ' and KaWei1 keeps its value from an earlier run.
                            If F4checkbox1 = True And point_End.X > point1.X Then
                                KaWei1 = Thickness - Abs(point_End.Y - point_End_pre.Y) + Buckle1_H
                            End If
                            If F4checkbox1 = False And point_End.X > point1.X Then
                                KaWei1 = Buckle1_H - Abs(point_End.Y - point_End_pre.Y)
                            End If
                            If F4checkbox1 = True And point_End.X < point1.X Then
                                KaWei1 = Thickness - Abs(point2.Y - point1.Y) + Buckle1_H
                            End If
                            If F4checkbox1 = False And point_End.X < point1.X Then
                                KaWei1 = Buckle1_H - Abs(point2.Y - point1.Y)
                            End If
                        End If
                    End If
                End If
                ' Buckle 2 follows the same loading and offset rules as buckle 1, using
                ' F4checkbox2, Buckle2_H and KaWei2.
                If Buckle2J_direction = False Then
                    If F3checkbox10 = True Or F3checkbox12 = True Or F2checkbox12 = True Then
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle2\Buckle2.HDs")
                        Buckle2Data = obj1.GETBuckle()
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle2\Buckle2_Mirrored.HDs")
                        Buckle2Data_Mirrored = obj1.GETBuckle
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle2\LOWER_Buckle2.HDs")
                        LOWER_Buckle2Data = obj1.GETBuckle()
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle2\LOWER_Buckle2_Mirrored.HDs")
                        LOWER_Buckle2Data_Mirrored = obj1.GETBuckle
                        dataList = Buckle2Data(0)
                        If dataList.Count >= 2 Then
                            Dim point1 As Point2d = dataList(0).Item1
                            Dim point2 As Point2d = dataList(1).Item1
                            Dim point_End As Point2d = dataList(dataList.Count - 1).Item1
                            Dim point_End_pre As Point2d = dataList(dataList.Count - 2).Item1
                            If F4checkbox2 = True And point_End.X > point1.X Then
                                KaWei2 = Thickness - Abs(point_End.Y - point_End_pre.Y) + Buckle2_H
                            End If
                            If F4checkbox2 = False And point_End.X > point1.X Then
                                KaWei2 = Buckle2_H - Abs(point_End.Y - point_End_pre.Y)
                            End If
                            If F4checkbox2 = True And point_End.X < point1.X Then
                                KaWei2 = Thickness - Abs(point2.Y - point1.Y) + Buckle2_H
                            End If
                            If F4checkbox2 = False And point_End.X < point1.X Then
                                KaWei2 = Buckle2_H - Abs(point2.Y - point1.Y)
                            End If
                        End If
                    End If

                End If
                ' In the mirrored case the plain file is stored in the _Mirrored field and the
                ' mirrored file in the plain field, so later code reading Buckle1Data gets the
                ' mirrored shape.
                If Buckle1J_direction = True Then
                    If F3checkbox9 = True Or F3checkbox11 = True Or F2checkbox11 = True Then
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle1\Buckle1.HDs")
                        Buckle1Data_Mirrored = obj1.GETBuckle()
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle1\Buckle1_Mirrored.HDs")
                        Buckle1Data = obj1.GETBuckle
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle1\LOWER_Buckle1.HDs")
                        LOWER_Buckle1Data_Mirrored = obj1.GETBuckle()
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle1\LOWER_Buckle1_Mirrored.HDs")
                        LOWER_Buckle1Data = obj1.GETBuckle
                        ' 从卡扣的数据里面找到偏移位置的数据
                        dataList = Buckle1Data_Mirrored(0)
                        ' 确保列表至少有两个数据点
                        If dataList.Count >= 2 Then
                            Dim point1 As Point2d = dataList(0).Item1
                            Dim point2 As Point2d = dataList(1).Item1
                            Dim point_End As Point2d = dataList(dataList.Count - 1).Item1
                            Dim point_End_pre As Point2d = dataList(dataList.Count - 2).Item1
                            If F4checkbox1 = True And point_End.X > point1.X Then
                                KaWei1 = Thickness - Abs(point_End.Y - point_End_pre.Y) + Buckle1_H
                            End If
                            If F4checkbox1 = False And point_End.X > point1.X Then
                                KaWei1 = Buckle1_H - Abs(point_End.Y - point_End_pre.Y)
                            End If
                            If F4checkbox1 = True And point_End.X < point1.X Then
                                KaWei1 = Thickness - Abs(point2.Y - point1.Y) + Buckle1_H
                            End If
                            If F4checkbox1 = False And point_End.X < point1.X Then
                                KaWei1 = Buckle1_H - Abs(point2.Y - point1.Y)
                            End If
                        End If
                    End If

                End If
                ' Buckle 2 is swapped the same way when its direction flag is set.
                If Buckle2J_direction = True Then
                    If F3checkbox10 = True Or F3checkbox12 = True Or F2checkbox12 = True Then
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle2\Buckle2.HDs")
                        Buckle2Data_Mirrored = obj1.GETBuckle
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle2\Buckle2_Mirrored.HDs")
                        Buckle2Data = obj1.GETBuckle()
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle2\LOWER_Buckle2.HDs")
                        LOWER_Buckle2Data_Mirrored = obj1.GETBuckle()
                        obj1.FilePath = System.IO.Path.Combine(Mydir, "Buckle\Buckle2\LOWER_Buckle2_Mirrored.HDs")
                        LOWER_Buckle2Data = obj1.GETBuckle
                        dataList = Buckle2Data_Mirrored(0)
                        If dataList.Count >= 2 Then
                            Dim point1 As Point2d = dataList(0).Item1
                            Dim point2 As Point2d = dataList(1).Item1
                            Dim point_End As Point2d = dataList(dataList.Count - 1).Item1
                            Dim point_End_pre As Point2d = dataList(dataList.Count - 2).Item1
                            If F4checkbox2 = True And point_End.X > point1.X Then
                                KaWei2 = Thickness - Abs(point_End.Y - point_End_pre.Y) + Buckle2_H
                            End If
                            If F4checkbox2 = False And point_End.X > point1.X Then
                                KaWei2 = Buckle2_H - Abs(point_End.Y - point_End_pre.Y)
                            End If
                            If F4checkbox2 = True And point_End.X < point1.X Then
                                KaWei2 = Thickness - Abs(point2.Y - point1.Y) + Buckle2_H
                            End If
                            If F4checkbox2 = False And point_End.X < point1.X Then
                                KaWei2 = Buckle2_H - Abs(point2.Y - point1.Y)
                            End If
                        End If
                    End If

                End If

                ' The buckle width is the horizontal span between the profile's first and last
                ' points. For example, a start X of 0 and an end X of -40 give 40. It relies on
                ' Buckle1Data having been loaded under the same checkbox condition above.
                If F3checkbox9 = True Or F3checkbox11 = True Or F2checkbox11 = True Then
                    Dim points As List(Of Tuple(Of Point2d, Double)) = Buckle1Data(0)
                    Dim startX As Double = points(0).Item1.X
                    Dim endX As Double = points(points.Count - 1).Item1.X
                    Buckle1WH = Abs(endX - startX)
                End If

                If F3checkbox10 = True Or F3checkbox12 = True Or F2checkbox12 = True Then
                    Dim points As List(Of Tuple(Of Point2d, Double)) = Buckle2Data(0)
                    Dim startX As Double = points(0).Item1.X
                    Dim endX As Double = points(points.Count - 1).Item1.X
                    Buckle2WH = Abs(endX - startX)
                End If

                ' The shared buckle routines run only after the profiles, KaWei values and widths
                ' above are set.
                If F3checkbox9 = True Or F3checkbox11 = True Or F2checkbox11 = True Then
                    Share_Buckle1()
                End If
                If F3checkbox10 = True Or F3checkbox12 = True Or F2checkbox12 = True Then
                    Share_Buckle2()
                End If

                ' These side lists are class fields that persist between runs, so clearing them
                ' keeps holes from a previous drawing out of this one.
                left_kakoukong_up.Clear()
                left_kakoukong_lower.Clear()
                right_kakoukong_up.Clear()
                right_kakoukong_lower.Clear()
                up_kakoukong_left.Clear()
                up_kakoukong_right.Clear()
                lower_kakoukong_left.Clear()
                lower_kakoukong_right.Clear()
                '寻找侧板的开始点和结束点
                For Each poly As Polyline In polylines2
                    width = mytest(poly.GeometricExtents.MaxPoint.X, poly.GeometricExtents.MinPoint.X, KeyPath)
                    height = mytest(poly.GeometricExtents.MaxPoint.Y, poly.GeometricExtents.MinPoint.Y, KeyPath)

                    If Abs(poly.GeometricExtents.MinPoint.X - sideL) < valueRCha Then
                        Dim a1 As Double = poly.GeometricExtents.MaxPoint.Y - sideD
                        Dim a2 As Double = poly.GeometricExtents.MinPoint.Y - sideD
                        left_kakoukong_up.Add(a1)
                        left_kakoukong_lower.Add(a2)
                    End If
                    If Abs(poly.GeometricExtents.MaxPoint.X - sideR) < valueRCha Then
                        Dim a3 As Double = poly.GeometricExtents.MaxPoint.Y - sideD
                        Dim a4 As Double = poly.GeometricExtents.MinPoint.Y - sideD
                        right_kakoukong_up.Add(a3)
                        right_kakoukong_lower.Add(a4)
                    End If
                    If Abs(poly.GeometricExtents.MaxPoint.Y - sideU) < valueRCha Then
                        Dim a5 As Double = poly.GeometricExtents.MinPoint.X - sideL
                        Dim a6 As Double = poly.GeometricExtents.MaxPoint.X - sideL
                        up_kakoukong_left.Add(a5)
                        up_kakoukong_right.Add(a6)
                    End If
                    If Abs(poly.GeometricExtents.MinPoint.Y - sideD) < valueRCha Then
                        Dim a7 As Double = poly.GeometricExtents.MinPoint.X - sideL
                        Dim a8 As Double = poly.GeometricExtents.MaxPoint.X - sideL
                        lower_kakoukong_left.Add(a7)
                        lower_kakoukong_right.Add(a8)
                    End If
                Next
                ' Every list is sorted in descending order. The upper and lower lists of a side
                ' are sorted separately, so the i-th entries still belong to the same panel only
                ' when the panels on that side do not overlap.
                left_kakoukong_up.Sort(Function(x, y) y.CompareTo(x))
                left_kakoukong_lower.Sort(Function(x, y) y.CompareTo(x))
                right_kakoukong_up.Sort(Function(x, y) y.CompareTo(x))
                right_kakoukong_lower.Sort(Function(x, y) y.CompareTo(x))
                up_kakoukong_left.Sort(Function(x, y) y.CompareTo(x))
                up_kakoukong_right.Sort(Function(x, y) y.CompareTo(x))
                lower_kakoukong_left.Sort(Function(x, y) y.CompareTo(x))
                lower_kakoukong_right.Sort(Function(x, y) y.CompareTo(x))

                '  创建壁板的开孔
                If F5Checkbox3 = False Then
                    leftWaiKuang()
                Else
                    leftWaiKuang_A()
                End If

                ' With n panels the wall stages advance the bar through 100 - n - (100 - n)/6*k
                ' for k = 5 down to 1. With 10 panels, for example, the stages show 15, 30, 45, 60
                ' and 75, then 89, and each panel adds 1 up to 99 before the final 100.
                Form.Cir1.Progress = 100 - polylines2.Count - (100 - polylines2.Count) / 6 * 5
                System.Windows.Forms.Application.DoEvents()

                If F5Checkbox3 = False Then
                    rightWaiKuang()
                Else
                    rightWaiKuang_A()
                End If

                Form.Cir1.Progress = 100 - polylines2.Count - (100 - polylines2.Count) / 6 * 4
                System.Windows.Forms.Application.DoEvents()

                If F5Checkbox3 = False Then
                    lowerWaiKuang()
                Else
                    lowerWaiKuang_A()
                End If

                Form.Cir1.Progress = 100 - polylines2.Count - (100 - polylines2.Count) / 6 * 3
                System.Windows.Forms.Application.DoEvents()

                If F5Checkbox3 = False Then
                    upperWaiKuang()
                Else
                    upperWaiKuang_A()
                End If

                Form.Cir1.Progress = 100 - polylines2.Count - (100 - polylines2.Count) / 6 * 2
                System.Windows.Forms.Application.DoEvents()

                ' The backboard is drawn only when F2checkbox1 is off.
                If F2checkbox1 = False Then
                    Backboard()
                End If

                Form.Cir1.Progress = 100 - polylines2.Count - (100 - polylines2.Count) / 6
                System.Windows.Forms.Application.DoEvents()

                ' Transverse panels go PanelGap right of maxBOX1. Vertical panels are placed a
                ' further PanelGap plus maxheight above the transverse row.
                transversestartPoint = New Point3d(maxBOX1 + PanelGap, leftstartPoint.Y - height1 + maxwidth, 0)

                ' With leftstartPoint.Y 300, height1 600, maxwidth 500, PanelGap 50 and maxheight
                ' 400, the transverse row starts at Y 200 and the vertical row at Y 650.
                VerticalstartPoint = New Point3d(maxBOX1 + PanelGap, leftstartPoint.Y - height1 + maxwidth + PanelGap + maxheight, 0)
                Form.Cir1.Progress = 100 - polylines2.Count - 1
                System.Windows.Forms.Application.DoEvents()
                For Each poly As Polyline In polylines2

                    ' The width and height fields are overwritten with raw extent differences for
                    ' each panel. holestart_X and holestart_Y hold the panel's lower-left corner
                    ' measured from the inner outline's origin, and they remain in fields while
                    ' the routines below run.
                    width = poly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X
                    height = poly.GeometricExtents.MaxPoint.Y - poly.GeometricExtents.MinPoint.Y
                    holestart_X = poly.GeometricExtents.MinPoint.X - sideL
                    holestart_Y = poly.GeometricExtents.MinPoint.Y - sideD
                    Label_Value += 1

                    ' The label is centred loosely on the panel: one text height left of centre
                    ' and half a height above it. The text joins the prefix and the running
                    ' number, so "A" and 3 give "A3".
                    If GetLabel_Text = True And GetLabel1_Text = True Then
                        Using acText1 As New MText()
                            acText1.SetDatabaseDefaults()
                            acText1.Location = New Point3d(poly.GeometricExtents.MinPoint.X + width / 2 - Label_TextH1, poly.GeometricExtents.MinPoint.Y + height / 2 + Label_TextH1 / 2, 0)
                            acText1.TextHeight = Label_TextH1
                            acText1.Contents = Label_Text & Label_Value
                            acText1.ColorIndex = Label_Color
                            acText1.Layer = layerName4
                            btr.AppendEntity(acText1)
                            tr.AddNewlyCreatedDBObject(acText1, True)
                        End Using
                    End If

                    ' The per-panel hole lists are cleared for every panel, so each call to
                    ' transverse or Vertical sees only the neighbours of the current panel.
                    T_kakoukong_UP_UP.Clear()
                    T_kakoukong_UP_LOWER.Clear()
                    T_kakoukong_LOWER_UP.Clear()
                    T_kakoukong_LOWER_LOWER.Clear()
                    V_kakoukong_left_UP.Clear()
                    V_kakoukong_left_LOWER.Clear()
                    V_kakoukong_right_UP.Clear()
                    V_kakoukong_right_LOWER.Clear()

                    '横板侧板的开孔尺寸
                    If width > height Then
                        Dim T_kakoukong_UP As Double
                        Dim T_kakoukong_LOWER As Double
                        Dim T_kakoukong_LOWER_Start As Double
                        Dim T_kakoukong_LOWER_End As Double
                        Lsaid = 0
                        Rsaid = 0
                        Tsaid_xia = 0
                        Tsaid_shang = 0
                        Psaid_Y = poly.GeometricExtents.MinPoint.Y - secondLargestPolyline.GeometricExtents.MinPoint.Y
                        If Abs(poly.GeometricExtents.MinPoint.X - sideL) < valueRCha Then
                            Lsaid = 1
                        End If
                        If Abs(poly.GeometricExtents.MaxPoint.X - sideR) < valueRCha Then
                            Rsaid = 1
                        End If
                        ' The inner width1 and height1 are loop locals that hide the fields of the
                        ' same name, so the field width1 set earlier is unchanged. The loop also
                        ' visits the current panel itself.
                        For Each Cpoly As Polyline In polylines2
                            Dim width1 = Cpoly.GeometricExtents.MaxPoint.X - Cpoly.GeometricExtents.MinPoint.X
                            Dim height1 = Cpoly.GeometricExtents.MaxPoint.Y - Cpoly.GeometricExtents.MinPoint.Y
                            If Abs(poly.GeometricExtents.MaxPoint.X - Cpoly.GeometricExtents.MinPoint.X) < valueRCha Then
                                Tsaid_xia = 1
                            End If
                            If Abs(poly.GeometricExtents.MinPoint.X - Cpoly.GeometricExtents.MaxPoint.X) < valueRCha Then
                                Tsaid_shang = 1
                            End If
                            If width1 < height1 Then

                                ' A vertical panel standing on this panel's top edge, strictly
                                ' inside its X span, adds a hole measured from the panel's left
                                ' end. For a panel spanning X 100 to 700 and a neighbour spanning
                                ' 300 to 318, the hole is 200 to 218. A neighbour flush with
                                ' either end is not recorded.
                                If Abs(poly.GeometricExtents.MaxPoint.Y - Cpoly.GeometricExtents.MinPoint.Y) < valueRCha Then

                                    If Cpoly.GeometricExtents.MinPoint.X > poly.GeometricExtents.MinPoint.X And Cpoly.GeometricExtents.MinPoint.X < poly.GeometricExtents.MaxPoint.X And Cpoly.GeometricExtents.MaxPoint.X > poly.GeometricExtents.MinPoint.X And Cpoly.GeometricExtents.MaxPoint.X < poly.GeometricExtents.MaxPoint.X Then
                                        T_kakoukong_UP = Cpoly.GeometricExtents.MinPoint.X - poly.GeometricExtents.MinPoint.X
                                        T_kakoukong_LOWER = Cpoly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X
                                        T_kakoukong_UP_UP.Add(T_kakoukong_UP)
                                        T_kakoukong_UP_LOWER.Add(T_kakoukong_LOWER)
                                    End If
                                End If

                                ' Vertical panels that end on this panel's bottom edge fill the
                                ' separate LOWER lists under the same strict-inside rule.
                                If Abs(poly.GeometricExtents.MinPoint.Y - Cpoly.GeometricExtents.MaxPoint.Y) < valueRCha Then

                                    If Cpoly.GeometricExtents.MinPoint.X > poly.GeometricExtents.MinPoint.X And Cpoly.GeometricExtents.MinPoint.X < poly.GeometricExtents.MaxPoint.X And Cpoly.GeometricExtents.MaxPoint.X > poly.GeometricExtents.MinPoint.X And Cpoly.GeometricExtents.MaxPoint.X < poly.GeometricExtents.MaxPoint.X Then
                                        T_kakoukong_LOWER_Start = Cpoly.GeometricExtents.MinPoint.X - poly.GeometricExtents.MinPoint.X
                                        T_kakoukong_LOWER_End = Cpoly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X
                                        T_kakoukong_LOWER_UP.Add(T_kakoukong_LOWER_Start)
                                        T_kakoukong_LOWER_LOWER.Add(T_kakoukong_LOWER_End)
                                    End If
                                End If

                            End If
                        Next
                        transverse()
                    End If

                    '纵板侧板的开孔尺寸
                    If width < height Then
                        Dim V_left_UP As Double
                        Dim V_left_LOWER As Double
                        Dim V_right_UP As Double
                        Dim V_right_LOWER As Double

                        Dsaid = 0
                        Usaid = 0
                        Vsaid_shang = 0
                        Vsaid_xia = 0
                        Psaid_X = poly.GeometricExtents.MinPoint.X - secondLargestPolyline.GeometricExtents.MinPoint.X
                        If Abs(poly.GeometricExtents.MinPoint.Y - sideD) < valueRCha Then
                            Dsaid = 1
                        End If
                        If Abs(poly.GeometricExtents.MaxPoint.Y - sideU) < valueRCha Then
                            Usaid = 1
                        End If

                        For Each Cpoly As Polyline In polylines2
                            Dim width1 = Cpoly.GeometricExtents.MaxPoint.X - Cpoly.GeometricExtents.MinPoint.X
                            Dim height1 = Cpoly.GeometricExtents.MaxPoint.Y - Cpoly.GeometricExtents.MinPoint.Y
                            If Abs(poly.GeometricExtents.MaxPoint.Y - Cpoly.GeometricExtents.MinPoint.Y) < valueRCha Then
                                Vsaid_shang = 1
                            End If
                            If Abs(poly.GeometricExtents.MinPoint.Y - Cpoly.GeometricExtents.MaxPoint.Y) < valueRCha Then
                                Vsaid_xia = 1
                            End If
                            If width1 > height1 Then

                                ' Horizontal neighbours touching this panel's left or right edge
                                ' are measured downward from the panel's top. With the panel
                                ' spanning Y 100 to 700 and a neighbour spanning 400 to 418, the
                                ' hole is 282 to 300.
                                If Abs(poly.GeometricExtents.MinPoint.X - Cpoly.GeometricExtents.MaxPoint.X) < valueRCha Then

                                    If Cpoly.GeometricExtents.MaxPoint.Y < poly.GeometricExtents.MaxPoint.Y And Cpoly.GeometricExtents.MaxPoint.Y > poly.GeometricExtents.MinPoint.Y And Cpoly.GeometricExtents.MinPoint.Y < poly.GeometricExtents.MaxPoint.Y And Cpoly.GeometricExtents.MinPoint.Y > poly.GeometricExtents.MinPoint.Y Then
                                        V_left_UP = poly.GeometricExtents.MaxPoint.Y - Cpoly.GeometricExtents.MaxPoint.Y
                                        V_left_LOWER = poly.GeometricExtents.MaxPoint.Y - Cpoly.GeometricExtents.MinPoint.Y
                                        V_kakoukong_left_UP.Add(V_left_UP)
                                        V_kakoukong_left_LOWER.Add(V_left_LOWER)
                                    End If
                                End If

                                If Abs(poly.GeometricExtents.MaxPoint.X - Cpoly.GeometricExtents.MinPoint.X) < valueRCha Then

                                    If Cpoly.GeometricExtents.MaxPoint.Y < poly.GeometricExtents.MaxPoint.Y And Cpoly.GeometricExtents.MaxPoint.Y > poly.GeometricExtents.MinPoint.Y And Cpoly.GeometricExtents.MinPoint.Y < poly.GeometricExtents.MaxPoint.Y And Cpoly.GeometricExtents.MinPoint.Y > poly.GeometricExtents.MinPoint.Y Then
                                        V_right_UP = poly.GeometricExtents.MaxPoint.Y - Cpoly.GeometricExtents.MaxPoint.Y
                                        V_right_LOWER = poly.GeometricExtents.MaxPoint.Y - Cpoly.GeometricExtents.MinPoint.Y
                                        V_kakoukong_right_UP.Add(V_right_UP)
                                        V_kakoukong_right_LOWER.Add(V_right_LOWER)
                                    End If
                                End If

                            End If
                        Next
                        Vertical()
                    End If

                    Form.Cir1.Progress += 1
                    System.Windows.Forms.Application.DoEvents()

                Next
                Form.Cir1.Progress = 100
                System.Windows.Forms.Application.DoEvents()
                Form.Close()

                ' The transaction is committed only on this path. The Catch handles only AutoCAD
                ' runtime exceptions, so any other exception leaves the Using block and discards
                ' the transaction.
                tr.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ed.WriteMessage(vbLf & "ErrorFP: " & ex.Message & vbLf)
                If Form IsNot Nothing Then
                    Form.Close()
                End If
            End Try
            ' These calls run after the commit or after a caught error, still inside the Using
            ' block. The early exits above skip them.
            box()
            If GetLabel = True Then
                GetText()
            End If

        End Using
        ' This final calculation runs only when the method reaches its end. Every Exit Sub or
        ' Return earlier in the method skips it.
        Dim oneObj As New valrirel.one
        oneObj.Calculate(KeyPath, _defaults)
    End Sub
End Class
End Namespace
