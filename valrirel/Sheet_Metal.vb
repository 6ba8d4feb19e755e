' Holds the drawing settings and the JM command for a sheet-metal unfolding tool in AutoCAD. JM
' first checks the key, then runJM reads a selection of polylines, MText and lines and pairs each
' polyline with its nearest later neighbour. It turns the pairs into PolyPT parts through
' GETopenPOLY and places the parts longest first on a grid from a picked point. Each part is
' unfolded by open or open_A, depending on HAHA. The public fields are read by these steps, so
' parameter() is called before any of them.
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports obmelia.PrileNor
Imports obmelia.PrileNor.twoPoly

Partial Public Class Sheet_Metal
    ''' <summary>
    ''' Passed to FindD8 in getpolyortext and passed again to Calculate once runJM has finished.
    ''' </summary>
    Private KeyPath As String
    ''' <summary>
    ''' The same instance is used for the key lookup and handed to Calculate at the end of runJM.
    ''' </summary>
    Dim mD8 As New SoftKey.D8
    Public M201, M304 As Boolean
    Public left_K, right_k, up_K, lower_K As Boolean
    Public paoyu, value_K As Double
    Public lenght As Double
    Public angle1, angle2 As Double
    Public segmentation As Double
    Public acColor_JG As Integer
    Public acColor_PC As Integer
    Public acColor_PC_fan As Integer
    Public acColor_HK As Integer
    Public acColor_KKK As Integer
    Public acColor_DB As Integer
    Public acColor_JD As Integer
    Public acColor_BZWZ As Integer
    Public acColor_BZX As Integer
    Public acColor_CCJX As Integer
    Public acColor_BQ As Integer
    Public Color1, Color2, Color3 As Integer
    Public layerName1, layerName2, layerName3, layerName4, DPlayerName1, DPlayerName2, DPlayerName3 As String
    Public F15textbox4, F15textbox5 As String
    Public Dash As Boolean
    Public F6checkbox1 As Boolean
    ''' <summary>
    ''' Spacing between placed parts: the X value sets the step within a row and the Y value the
    ''' drop to the next row.
    ''' </summary>
    Public jianju_X, jianju_Y As Double
    Public NOpc As Boolean
    Public KorTH_K, KorTH_TH As Boolean
    Public NOpc_TH As Double
    Public ZDBlength As Double
    Public ZDBbj As Double
    Public FDBlength As Double
    Public FDBbj As Double
    Public DYpy As Boolean
    Public DYlength As Boolean
    Public DYlength_line As Boolean
    Public EXvalue1, EXvalue2, EXvalue3 As Double
    Public EXone, EXtwo, EXoneORtwo, EXlineK As Boolean
    Public Bylayer1, Bylayer2, Bylayer3, Bylayer4 As Boolean
    Public M304bz As Double
    Public shiyi As Boolean
    Public Garea As Boolean
    Public AllArea As Double
    Public AllPCL As Double
    ''' <summary>
    ''' runJM sets Snum to 1 before each run.
    ''' </summary>
    Public frameTEXTcolor, Snum As Integer
    Public Useframe As Boolean
    ''' <summary>
    ''' Parts per row; when the running counter in runJM equals this value, placement wraps to a new
    ''' row.
    ''' </summary>
    Public MAXnum As Double
    Public DIMstyl1 As Boolean
    Public DIMstyl2 As Boolean
    Public Half As Boolean
    Public GT As New GETvalue
    ''' <summary>
    ''' When HAHA is True, each part is unfolded with open_A instead of open.
    ''' </summary>
    Public DIMdz, HAHA As Boolean
    Public SNcolor As Integer
    Public Precision, PrecisionINL As Integer
    Public DPColor1, DPColor2, DPColor3 As Integer


    ''' <summary>
    ''' targetColor must be "R,G,B"; fewer than three parts or non-integer text throws. An exact
    ''' match returns at once. Otherwise the entry with the smallest Euclidean RGB distance wins,
    ''' and the strict &lt; keeps the first of any tie. For example, target 250,0,0 against
    ''' 1=(255,0,0) and 5=(0,0,255) gives distances 5 and about 353.6, so the result is 1. An empty
    ''' dictionary returns 0.
    ''' </summary>
    Private Function FindAciIndexByRgb(aciColors As Dictionary(Of Integer, Color), targetColor As String) As Integer
        Dim targetR As Integer = Integer.Parse(targetColor.Split(","c)(0))
        Dim targetG As Integer = Integer.Parse(targetColor.Split(","c)(1))
        Dim targetB As Integer = Integer.Parse(targetColor.Split(","c)(2))

        Dim minDistance As Double = Double.MaxValue
        Dim closestIndex As Integer = 0

        For Each entry In aciColors
            ' 如果找到完全匹配的颜色，直接返回其索引
            If entry.Value.R = targetR AndAlso entry.Value.G = targetG AndAlso entry.Value.B = targetB Then
                Return entry.Key
            End If

            ' 计算当前颜色和目标颜色之间的欧几里得距离
            Dim deltaR As Double = CDbl(entry.Value.R) - CDbl(targetR)
            Dim deltaG As Double = CDbl(entry.Value.G) - CDbl(targetG)
            Dim deltaB As Double = CDbl(entry.Value.B) - CDbl(targetB)
            Dim currentDistance As Double = Math.Sqrt(deltaR * deltaR + deltaG * deltaG + deltaB * deltaB)

            ' 更新最小距离和最接近的颜色索引
            If currentDistance < minDistance Then
                minDistance = currentDistance
                closestIndex = entry.Key
            End If
        Next

        ' 如果没有完全匹配的颜色，返回最接近的颜色索引
        Return closestIndex
    End Function

    ''' <summary>
    ''' Expects a header line followed by lines of "index,R,G,B". A missing file throws
    ''' FileNotFoundException before anything is opened.
    ''' </summary>
    Private Function LoadAciColorsFromFile(filePath As String) As Dictionary(Of Integer, Color)
        Dim aciColors As New Dictionary(Of Integer, Color)

        ' 检查文件是否存在
        If Not System.IO.File.Exists(filePath) Then
            Throw New System.IO.FileNotFoundException("ACI颜色文件未找到：" & filePath)
        End If

        ' 逐行读取文件并解析颜色
        Using reader As New System.IO.StreamReader(filePath)
            ' 跳过表头
            reader.ReadLine()


            ' A blank or short line throws from Convert.ToInt32 or the array index. Colour parts
            ' outside 0-255 make Color.FromArgb throw. A repeated index overwrites the earlier
            ' entry.
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                Dim values As String() = line.Split(","c)

                ' 解析ACI索引和RGB值
                Dim aciIndex As Integer = Convert.ToInt32(values(0))
                Dim red As Integer = Convert.ToInt32(values(1))
                Dim green As Integer = Convert.ToInt32(values(2))
                Dim blue As Integer = Convert.ToInt32(values(3))

                ' 添加到字典中
                aciColors(aciIndex) = Color.FromArgb(red, green, blue)
            End While
        End Using

        Return aciColors
    End Function

    <Autodesk.AutoCAD.Runtime.CommandMethod("JM")>
    Public Sub getpolyortext()
        ' A nonzero result means the key was not found. A message is shown, Application.Exit is
        ' called and the method returns, so runJM never runs.
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            System.Windows.Forms.MessageBox.Show(
               "未找到加密锁,请插入加密锁后，再进行操作。",
               "错误",
               System.Windows.Forms.MessageBoxButtons.OK,
               System.Windows.Forms.MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return '失败
        End If
        runJM()
    End Sub

    ''' <summary>
    ''' JM behind the key check: select the sections, pick the place, unfold every part, add the
    ''' totals and lower the key's use counter.
    ''' </summary>
    Public Sub runJM()




        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database

        parameter()
        Snum = 1

        ' 提示用户选择图形
        Dim sframe As PromptSelectionOptions = New PromptSelectionOptions()
        sframe.MessageForAdding = "请选择材料截面图 "
        Dim selectionRes As PromptSelectionResult = ed.GetSelection(sframe)

        ' 检查用户的选择结果
        If selectionRes.Status <> PromptStatus.OK Then
            ed.WriteMessage("未选择截面图形")
            Return
        End If

        ' 用于存储所有选中的 Polyline 和 MText
        Dim allPolylines As New List(Of Polyline)
        Dim allTexts As New List(Of MText)


        Dim allline As New List(Of Line)

        ' 处理选中的对象
        Using trans As Transaction = acDoc.TransactionManager.StartTransaction()
            ' Entities are opened ForRead and are only valid while this transaction is open, which
            ' is why all later work stays inside the Using block. Objects other than Polyline,
            ' MText and Line are ignored.
            For Each objId As ObjectId In selectionRes.Value.GetObjectIds()
                Dim ent As Entity = TryCast(trans.GetObject(objId, OpenMode.ForRead), Entity)
                If TypeOf ent Is Polyline Then
                    allPolylines.Add(CType(ent, Polyline))
                ElseIf TypeOf ent Is MText Then
                    allTexts.Add(CType(ent, MText))
                ElseIf TypeOf ent Is Line Then
                    allline.Add(CType(ent, Line))
                End If
            Next

        ' A pair needs two polylines. Returning here disposes the transaction without a commit.
        If allPolylines.Count < 2 Then
            ed.WriteMessage("未找到截面图")
            Return
        End If
        Dim two_poly As New List(Of obmelia.PrileNor.twoPoly)
        ' Each polyline is paired with the closest polyline after it, and that partner is removed
        ' so it cannot pair again. With A, B and C where C is nearest A, the pair (A, C) is made
        ' and the list becomes A, B. At i=1 the inner loop has no later entry, so B stays
        ' unpaired. Each pair gets a new empty MText.
        For i As Integer = 0 To allPolylines.Count - 2
            Dim minDistance As Double = Double.MaxValue
            Dim closestPolyline As Polyline = Nothing
            For j As Integer = i + 1 To allPolylines.Count - 1
                Dim distance As Double = FindMinDistanceBetweenPolylines(allPolylines(i), allPolylines(j))
                If distance < minDistance Then
                    minDistance = distance
                    closestPolyline = allPolylines(j)
                End If
            Next j

            If Not closestPolyline Is Nothing Then
                two_poly.Add(New obmelia.PrileNor.twoPoly(allPolylines(i), closestPolyline, New MText))
                allPolylines.Remove(closestPolyline)
            End If
        Next i
        Dim polyList As List(Of obmelia.PrileNor.PolyPT) = GETopenPOLY(allTexts, two_poly, ed, 1)

        ' When no part is recognised, the transaction is committed and the command stops before
        ' asking for a position.
        If polyList.Count = 0 Then
            ed.WriteMessage("未识别到截面图")
            trans.Commit()
            Return
        End If

        ' 获取放置位置 
        Dim ptOptions As PromptPointOptions = New PromptPointOptions("请选择放置位置: ")
        Dim pointRes As PromptPointResult = ed.GetPoint(ptOptions)
        If pointRes.Status <> PromptStatus.OK Then
            trans.Commit()
            Return
        End If

        Dim targetPt As Point3d = pointRes.Value


        ' 先排序，把长的放在前面
        polyList.Sort(
            Function(x, y)
                Return y.Lenght.CompareTo(x.Lenght)
            End Function
            )

        Dim SNnum As Integer = 0
        For Each curPoly As obmelia.PrileNor.PolyPT In polyList
            SNnum = SNnum + 1

            ' Every part starts at the current grid point, even if it is not unfolded below.
            curPoly.StartPoint = targetPt


            ' Only parts with Poly_red set are unfolded, but the grid still advances for the
            ' others.
            If curPoly.Poly_red <> Nothing Then
                '如果是插入角度则需要单独解析
                If HAHA = True Then
                    open_A(curPoly, allline)
                Else
                    open(curPoly, allline)
                End If
            End If
            ' The horizontal step is twice jianju_X without a frame and jianju_X with one, so
            ' jianju_X = 100 gives 200 or 100.
            Dim bf As Double

            If Useframe = False Then
                bf = jianju_X * 2
            End If

            If Useframe = True Then
                bf = jianju_X
            End If

            ' With MAXnum = 3, Useframe True, jianju_X = 100 and a pick at (0,0), parts go to
            ' (0,0), (100,0) and (200,0). After the third part the point returns to X 0 and drops
            ' by jianju_Y, and the counter restarts.
            If SNnum = MAXnum Then
                targetPt = New Point3d(pointRes.Value.X, targetPt.Y - jianju_Y, 0)
                SNnum = 0
            Else
                targetPt = New Point3d(targetPt.X + bf, targetPt.Y, 0) ' 更新 targetPt
            End If


        Next

        If Garea = True Then
            ' The totals go at targetPt after its last advance, which is the next free grid slot.
            GETALLarea(AllArea, targetPt, 30, AllPCL)
        End If
            ' Committing keeps the changes made inside this transaction.
            trans.Commit()
        End Using
        Dim AAA As New one
        ' Runs after the transaction is closed, with the same KeyPath and mD8 used by the key
        ' check.
        AAA.Calculate(KeyPath, mD8) '进行计算
    End Sub

    ''' <summary>Disposes the curves an offset gave, once their points have been read.</summary>
    Public Shared Sub DisposeCurves(ByVal curves As DBObjectCollection)
        ' Each item is disposed; the collection object itself is left to the caller.
        For Each curve As DBObject In curves
            curve.Dispose()
        Next
    End Sub
End Class
