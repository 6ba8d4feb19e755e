' Draws a row of bent strip pieces into model space, in groups, inside one transaction that is
' committed at the end. Each piece is a left and a right spline taken from offset point lists. The
' piece's start and end sides are closed with a line or an arc, except the side picked by INHDB,
' which is left open. Along that open side a bend profile polyline joins the first piece of the
' group to the last. Each group also gets labels, optional start and end extensions built from
' getpt_st and getpt_en, and a horizontal and a vertical dimension. The origin moves right one
' pitch per piece and by an extra gap per group.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports obmelia

Partial Public Class route_open

    ''' <summary>
    ''' leftSPpt and rightSPpt are offsets from a piece origin, and both must be non-empty because
    ''' their first and last points are indexed. ARCstartpoint is ByRef and comes back shifted.
    ''' minpointHBD and maxpointHBD can only be lowered and raised, so the caller must seed them.
    ''' INHDB 1 leaves the start side open for the bend, INHDB 2 leaves the end side open, and any
    ''' other value closes both sides.
    ''' </summary>
    Public Sub inHBDtrue(ByVal db As Database, ByRef ARCstartpoint As Point3d, ByVal hhhh As Double,
                         ByVal RedARClth As Double, ByVal ARCpt As List(Of Point3d), ByVal leftSPpt As List(Of Point3d), ByVal rightSPpt As List(Of Point3d), ByVal routePT As PrileNor.routePT, ByVal poly As Polyline,
                         ByVal RopieceAngle As Double, ByVal Ropiece As Integer,
                         ByVal stFDag As Double, ByVal enFDag As Double,
                         ByVal st As Point3d, ByVal en As Point3d,
                         ByVal stfd As Boolean, ByVal enfd As Boolean, ByVal MAXlength As Double, ByVal INHDB As Integer, ByVal hh As Double,
                         ByVal TXvalue As String, ByVal BIAO As Double, ByVal RopieceG As Integer,
                         ByRef minpointHBD As Double, ByRef maxpointHBD As Double,
                         ByVal STradiu As Double, ByVal ENradiu As Double)
        '起止点数据
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            ' Model space is opened for write so every entity below can be appended; nothing is
            ' kept unless Commit is reached, so an exception part way leaves the drawing
            ' unchanged.
            acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            '第一步  基础数据准备
            ARCstartpoint = New Point3d(ARCstartpoint.X - hhhh / 2, ARCstartpoint.Y + RedARClth + BIAO * 5, 0)
            ' ARCstartpoint has just been moved left by half of hhhh and up by RedARClth plus five
            ' BIAO, and the caller sees that moved point. QDstartpt is the origin of the current
            ' piece and moves right as pieces are drawn.
            Dim QDstartpt As Point3d = ARCstartpoint '起点
            '第二步  抓取线的左右SPLIt
            Dim STendsJG As Boolean = True '起止
            ' Both lengths are overwritten for every piece, so after a group they hold the last
            ' piece's left-outline end Y and start Y; they bound the vertical dimension.
            Dim MAXSTstLSTlenth As Double
            Dim MAXstLSTlenth As Double
            ' GHbasepoint and GHendpoint are assigned only in the branches where INHDB is 1 or 2.
            Dim GHbasepoint As Point3d '基点存储 用于折弯取点
            Dim GHendpoint As Point3d '右端基点
            Dim LSTden As New List(Of Point3d)  '第一根 左折弯末端
            ' Both names refer to one list, still in piece-relative offsets, unlike LSTden, which
            ' is built in absolute coordinates.
            Dim LSTdenC As List(Of Point3d) = leftSPpt ' 左折弯 末端   非曲率直起点

            '定义列表数组
            Dim lefMAXpiece As Integer
            ' This is an integer division, and the first Ropiece Mod RopieceG groups take one
            ' extra piece. Ropiece 7 in 2 groups gives 4 then 3, and Ropiece 5 in 2 groups gives
            ' 3 then 2. A RopieceG of 0 makes the division throw.
            lefMAXpiece = Ropiece \ RopieceG
            ' Each group draws its pieces, then its own bend profile, labels, extensions and
            ' dimensions.
            For rg As Integer = 0 To RopieceG - 1 Step 1
                Dim LEFmubiaopiece As Integer
                If rg < Ropiece Mod RopieceG Then
                    LEFmubiaopiece = lefMAXpiece + 1
                Else
                    LEFmubiaopiece = lefMAXpiece
                End If
                ' Reset per group so the start extension comes from this group's first piece and
                ' not the previous group's.
                LSTden = New List(Of Point3d)
                STendsJG = True

                ' Each piece is the same outline pair placed at QDstartpt, which advances by
                ' MAXlength after the piece.
                For lefp As Integer = 0 To LEFmubiaopiece - 1 Step 1
                    '组合SPLINE
                    Dim LSTSydC As Point3dCollection = New Point3dCollection
                    Dim LSTSydC2 As Point3dCollection = New Point3dCollection
                    '钢筋直线拼接
                    For Each LSTgc As Point3d In leftSPpt   '第一组钢筋整段
                        ' Every offset point is added to the piece origin with Z forced to 0.
                        LSTSydC.Add(New Point3d(QDstartpt.X + LSTgc.X, QDstartpt.Y + LSTgc.Y, 0))
                    Next
                    Using acSpl As Spline = New Spline(LSTSydC, 0, 0)
                        acSpl.Layer = Sheet_Metal.layerName1
                        ' With Bylayer1 set, the spline keeps the layer's colour and linetype;
                        ' otherwise colour acColor_JG and Continuous are forced. The same rule is
                        ' repeated for every entity below.
                        If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                            acSpl.ColorIndex = Sheet_Metal.acColor_JG
                            acSpl.Linetype = "Continuous" '线型
                        End If
                        acBlkTblRec.AppendEntity(acSpl)
                        trans.AddNewlyCreatedDBObject(acSpl, True)
                    End Using
                    For Each LSTgc As Point3d In rightSPpt   '第一组钢筋整段
                        LSTSydC2.Add(New Point3d(QDstartpt.X + LSTgc.X, QDstartpt.Y + LSTgc.Y, 0))
                    Next
                    Using acSpl As Spline = New Spline(LSTSydC2, 0, 0)
                        acSpl.Layer = Sheet_Metal.layerName1
                        If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                            acSpl.ColorIndex = Sheet_Metal.acColor_JG
                            acSpl.Linetype = "Continuous" '线型
                        End If
                        acBlkTblRec.AppendEntity(acSpl)
                        trans.AddNewlyCreatedDBObject(acSpl, True)
                    End Using

                    '左右折弯端点连接
                    If INHDB <> 1 Then
                        ' The start side joins the first points of the two outlines; when INHDB is
                        ' 1 this side is left open for the bend.
                        Dim L1 As Point3d = New Point3d(QDstartpt.X + leftSPpt(0).X, QDstartpt.Y + leftSPpt(0).Y, 0) '根据起始点重新定义 拼接点
                        Dim L2 As Point3d = New Point3d(QDstartpt.X + rightSPpt(0).X, QDstartpt.Y + rightSPpt(0).Y, 0)
                        Dim ln As Line = New Line(L1, L2)
                        ' A zero radius closes the side with the straight line itself.
                        If STradiu = 0 Then '判断REDV里线头是否大于0 
                            ln.Layer = Sheet_Metal.layerName1
                            If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                                ln.ColorIndex = Sheet_Metal.acColor_JG
                                ln.Linetype = "Continuous" '线型
                            End If
                            acBlkTblRec.AppendEntity(ln)
                            trans.AddNewlyCreatedDBObject(ln, True)
                        End If
                        If STradiu > 0 Then  '有圆弧 则起始端不是直线  尾部打折的情况

                            ' Statan is the central angle over the chord. StaHH is the distance
                            ' from the centre to the chord midpoint. For a chord of 10 and a
                            ' radius of 10, asin(0.5) gives 30°, so Statan is 60° and StaHH is
                            ' about 8.66. The absolute radius must be at least half the chord, or
                            ' Math.Asin returns NaN.
                            Dim Statan As Double = Math.Asin(ln.Length / (2 * STradiu)) * 2
                            Dim StaHH As Double = STradiu * Math.Cos(Statan / 2)
                            Dim Stastart As Double
                            Dim StaEND As Double
                            ' The arc is centred at -90°, so the centre sits above the chord and
                            ' the arc bulges below it. In the example it runs from 240° to 300°
                            ' and dips about 1.34 under the chord.
                            Stastart = -Math.PI / 2 - (Statan / 2)
                            StaEND = -Math.PI / 2 + (Statan / 2)
                            ' The centre is placed above the chord midpoint measured from L1,
                            ' which assumes L2 lies level with L1 and to its right.
                            Dim Starc1 As Arc = New Arc(New Point3d(L1.X + ln.Length / 2, L1.Y + StaHH, 0), STradiu, Stastart, StaEND)
                            Dim STSar1 As Double = Starc1.StartAngle
                            Dim STEar1 As Double = Starc1.EndAngle
                            Starc1.Layer = Sheet_Metal.layerName1
                            If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                                Starc1.ColorIndex = Sheet_Metal.acColor_JG
                                Starc1.Linetype = "Continuous" '线型
                            End If
                            acBlkTblRec.AppendEntity(Starc1)
                            trans.AddNewlyCreatedDBObject(Starc1, True)

                        End If
                        If STradiu < 0 Then  '有圆弧 则起始端不是直线  尾部打折的情况

                            ' A negative radius mirrors the case: the centre goes below the chord,
                            ' the angles are centred at +90°, and the arc bulges upward with
                            ' radius -STradiu.
                            Dim Statan As Double = Math.Asin(ln.Length / (2 * -STradiu)) * 2
                            Dim StaHH As Double = -STradiu * Math.Cos(Statan / 2)
                            Dim STstart As Double
                            Dim STend As Double
                            STstart = Math.PI / 2 - (Statan / 2)
                            STend = Math.PI / 2 + (Statan / 2)
                            Dim Starc1 As Arc = New Arc(New Point3d(L1.X + ln.Length / 2, L1.Y - StaHH, 0), -STradiu, STstart, STend)
                            Dim STSar1 As Double = Starc1.StartAngle
                            Dim STEar1 As Double = Starc1.EndAngle
                            Starc1.Layer = Sheet_Metal.layerName1
                            If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                                Starc1.ColorIndex = Sheet_Metal.acColor_JG
                                Starc1.Linetype = "Continuous" '线型
                            End If
                            acBlkTblRec.AppendEntity(Starc1)
                            trans.AddNewlyCreatedDBObject(Starc1, True)
                        End If
                        ' When an arc is drawn, the line only supplies the chord length and is
                        ' never appended, so it is disposed here.
                        If STradiu <> 0 Then ln.Dispose()
                    Else  '最后两个端点 连续杆件打折的配置
                        If lefp = 0 Then
                            ' The left start point of the group's first piece anchors the bend
                            ' profile.
                            GHbasepoint = New Point3d(QDstartpt.X + leftSPpt(0).X, QDstartpt.Y + leftSPpt(0).Y, 0)  '复制到右端  用于折弯画图
                        End If
                        ' The right start point of the group's last piece ends the bend profile.
                        If lefp = LEFmubiaopiece - 1 Then
                            GHendpoint = New Point3d(QDstartpt.X + rightSPpt(0).X, QDstartpt.Y + rightSPpt(0).Y, 0)
                        End If
                    End If

                    If INHDB <> 2 Then
                        ' The end side joins the last points of the two outlines; when INHDB is 2
                        ' this side is left open for the bend.
                        Dim L1 As Point3d = New Point3d(QDstartpt.X + leftSPpt(leftSPpt.Count - 1).X, QDstartpt.Y + leftSPpt(leftSPpt.Count - 1).Y, 0) '根据起始点重新定义 拼接点
                        Dim L2 As Point3d = New Point3d(QDstartpt.X + rightSPpt(rightSPpt.Count - 1).X, QDstartpt.Y + rightSPpt(rightSPpt.Count - 1).Y, 0)
                        Dim lnEn As Line = New Line(L1, L2)
                        If ENradiu = 0 Then '如果圆弧半径为0 则适合执行直折弯
                            lnEn.Layer = Sheet_Metal.layerName1
                            If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                                lnEn.ColorIndex = Sheet_Metal.acColor_JG
                                lnEn.Linetype = "Continuous" '线型
                            End If
                            acBlkTblRec.AppendEntity(lnEn)
                            trans.AddNewlyCreatedDBObject(lnEn, True)
                        End If
                        If ENradiu > 0 Then  '当圆弧存在的时候 执行圆弧打折
                            ' On the end side the signs are swapped. A positive radius puts the
                            ' centre below the chord, with angles around +90°, so the arc bulges
                            ' upward. For a chord of 10 and a radius of 10 the arc spans 60° to
                            ' 120° and rises about 1.34.
                            Dim Enan As Double = Math.Asin(lnEn.Length / (2 * ENradiu)) * 2
                            Dim EnHH As Double = ENradiu * Math.Cos(Enan / 2)
                            Dim Enstart As Double
                            Dim ENend As Double
                            Enstart = Math.PI / 2 - Enan / 2
                            ENend = Math.PI / 2 + Enan / 2
                            Dim Enarc1 As Arc = New Arc(New Point3d(L1.X + lnEn.Length / 2, L1.Y - EnHH, 0), ENradiu, Enstart, ENend)
                            Dim Ensar1 As Double = Enarc1.StartAngle
                            Dim ENear1 As Double = Enarc1.EndAngle
                            Enarc1.Layer = Sheet_Metal.layerName1
                            If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                                Enarc1.ColorIndex = Sheet_Metal.acColor_JG
                                Enarc1.Linetype = "Continuous" '线型
                            End If
                            acBlkTblRec.AppendEntity(Enarc1)
                            trans.AddNewlyCreatedDBObject(Enarc1, True)
                        End If
                        If ENradiu < 0 Then  '有圆弧 则起始端不是直线  尾部打折的情况
                            ' A negative end radius puts the centre above the chord, with angles
                            ' around -90°, so the arc bulges downward.
                            Dim Enan As Double = Math.Asin(lnEn.Length / (2 * -ENradiu)) * 2
                            Dim EnHH As Double = -ENradiu * Math.Cos(Enan / 2)
                            Dim Enstart As Double
                            Dim ENend As Double
                            Enstart = -Math.PI / 2 - Enan / 2
                            ENend = -Math.PI / 2 + Enan / 2
                            Dim Enarc1 As Arc = New Arc(New Point3d(L1.X + lnEn.Length / 2, L1.Y + EnHH, 0), -ENradiu, Enstart, ENend)
                            Dim Ensar1 As Double = Enarc1.StartAngle
                            Dim ENear1 As Double = Enarc1.EndAngle
                            Enarc1.Layer = Sheet_Metal.layerName1
                            If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                                Enarc1.ColorIndex = Sheet_Metal.acColor_JG
                                Enarc1.Linetype = "Continuous" '线型
                            End If
                            acBlkTblRec.AppendEntity(Enarc1)
                            trans.AddNewlyCreatedDBObject(Enarc1, True)
                        End If '收尾端起始画圆弧
                        ' As on the start side, the chord line is discarded when an arc replaces
                        ' it.
                        If ENradiu <> 0 Then lnEn.Dispose()
                    Else  '最后两个端点 连续杆件打折的配置
                        If lefp = 0 Then
                            ' Same anchors as on the start side, but taken from the last outline
                            ' points.
                            GHbasepoint = New Point3d(QDstartpt.X + leftSPpt(leftSPpt.Count - 1).X, QDstartpt.Y + leftSPpt(leftSPpt.Count - 1).Y, 0)  '复制到右端  用于折弯画图
                        End If
                        If lefp = LEFmubiaopiece - 1 Then
                            GHendpoint = New Point3d(QDstartpt.X + rightSPpt(rightSPpt.Count - 1).X, QDstartpt.Y + rightSPpt(rightSPpt.Count - 1).Y, 0)
                        End If
                    End If

                    ' LSTden is filled once per group, from its first piece only. It holds that piece's
                    ' right outline moved one pitch (MAXlength) to the left, in absolute
                    ' coordinates, and the start extension is built from it.
                    If STendsJG = True Then
                        '钢筋直线拼接
                        For Each LSTgc As Point3d In rightSPpt   '第一组钢筋整段
                            LSTden.Add(New Point3d(QDstartpt.X + LSTgc.X - MAXlength, QDstartpt.Y + LSTgc.Y, 0))
                        Next
                        STendsJG = False
                    End If
                    ' Absolute Y of the left outline's last and first points for this piece.
                    MAXSTstLSTlenth = QDstartpt.Y + leftSPpt(leftSPpt.Count - 1).Y
                    MAXstLSTlenth = QDstartpt.Y + leftSPpt(0).Y
                    '整体向右复制
                    QDstartpt = New Point3d(QDstartpt.X + MAXlength, ARCstartpoint.Y, 0)
                Next
                '折弯左侧MANY改尺寸
                Dim HBDH As Double
                ' INHDB picks the bend direction and the labels. With TXvalue "5", INHDB 1 gives
                ' HBDH = -hh, NUMHBDC 4 and NUMfx 1. INHDB 2 gives HBDH = hh, NUMHBDC 6 and NUMfx
                ' -1. For other values all three stay 0.
                Dim NUMHBDC As Double
                Dim NUMfx As Double
                If INHDB = 1 Then
                    HBDH = -hh
                    ' TXvalue is a String converted to a number for the arithmetic, so a
                    ' non-numeric value throws here.
                    NUMHBDC = TXvalue - 1
                    NUMfx = 1
                End If
                If INHDB = 2 Then
                    HBDH = hh
                    NUMHBDC = TXvalue + 1
                    NUMfx = -1
                End If
                ' The widening distance and its switch are read from stored settings.
                Dim hbdEXH As Double = ValueReader.GETdouble("Page18", "", "HbexValue")  '弯边预留距离
                Dim HBDpt As Polyline = New Polyline   '绘制数据MANYHBD  
                Dim HBDpt1 As Line = New Line
                ' Six-vertex profile with legs pushed outward by hbdEXH. With GHbasepoint (0,0),
                ' GHendpoint (100,0), hbdEXH 5 and HBDH -20, the vertices are (0,0), (-5,0),
                ' (-5,-20), (105,-20), (105,0) and (100,0).
                If ValueReader.GETBoolean("Page18", "", "Hbex") = True And hbdEXH > 0 Then   '只有整个间距打断才执行
                    HBDpt.AddVertexAt(0, New Point2d(GHbasepoint.X, GHbasepoint.Y), 0, 0, 0) '洗导安装凹槽线
                    HBDpt.AddVertexAt(1, New Point2d(GHbasepoint.X - hbdEXH, GHbasepoint.Y), 0, 0, 0)
                    HBDpt.AddVertexAt(2, New Point2d(GHbasepoint.X - hbdEXH, GHbasepoint.Y + HBDH), 0, 0, 0)
                    HBDpt.AddVertexAt(3, New Point2d(GHendpoint.X + hbdEXH, GHbasepoint.Y + HBDH), 0, 0, 0)
                    HBDpt.AddVertexAt(4, New Point2d(GHendpoint.X + hbdEXH, GHendpoint.Y), 0, 0, 0)
                    HBDpt.AddVertexAt(5, New Point2d(GHendpoint.X, GHendpoint.Y), 0, 0, 0)

                    ' HBDpt1 is the outer left leg; its midpoint places the optional number label.
                    HBDpt1 = New Line(HBDpt.GetPoint3dAt(1), HBDpt.GetPoint3dAt(2))
                    ' maxpointHBD records the rightmost X reached, including the widened leg.
                    If GHendpoint.X + hbdEXH > maxpointHBD Then
                        maxpointHBD = GHendpoint.X + hbdEXH
                    End If
                Else
                    ' Plain four-vertex profile: down or up by HBDH at GHbasepoint.X, across, and
                    ' back at GHendpoint.X.
                    HBDpt.AddVertexAt(0, New Point2d(GHbasepoint.X, GHbasepoint.Y), 0, 0, 0) '洗导安装凹槽线
                    HBDpt.AddVertexAt(1, New Point2d(GHbasepoint.X, GHbasepoint.Y + HBDH), 0, 0, 0)
                    HBDpt.AddVertexAt(2, New Point2d(GHendpoint.X, GHbasepoint.Y + HBDH), 0, 0, 0) '验导安装凹槽线
                    HBDpt.AddVertexAt(3, New Point2d(GHendpoint.X, GHendpoint.Y), 0, 0, 0)
                    ' Here the left leg runs from vertex 0 to vertex 1.
                    HBDpt1 = New Line(HBDpt.GetPoint3dAt(0), HBDpt.GetPoint3dAt(1))
                    If GHendpoint.X > maxpointHBD Then
                        maxpointHBD = GHendpoint.X
                    End If
                End If

                HBDpt.Layer = Sheet_Metal.layerName1
                If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                    HBDpt.ColorIndex = Sheet_Metal.acColor_JG
                    HBDpt.Linetype = "Continuous" '线型
                End If
                acBlkTblRec.AppendEntity(HBDpt)
                trans.AddNewlyCreatedDBObject(HBDpt, True)
                '标注分别写个序号 左边一个 右边一个

                If rg = 0 Then
                    ' The two labels are drawn for the first group only.
                    Dim itext As MText = New MText '顺序号
                    ' The sequence label sits five BIAO left of the base point and hh/2 below it,
                    ' whichever way the bend goes.
                    itext.Location = (New Point3d(GHbasepoint.X - BIAO * 5, GHbasepoint.Y - hh / 2, 0))
                    itext.TextHeight = BIAO * 2
                    ' The numeric NUMHBDC is converted to text for Contents.
                    itext.Contents = NUMHBDC
                    itext.Attachment = AttachmentPoint.MiddleCenter
                    itext.ColorIndex = 2
                    acBlkTblRec.AppendEntity(itext)
                    trans.AddNewlyCreatedDBObject(itext, True)

                    Dim Textmtext As MText = New MText '标注
                    ' NUMfx puts the TXvalue label three BIAO above the base point for INHDB 1 and
                    ' below it for INHDB 2.
                    Textmtext.Location = (New Point3d(GHbasepoint.X - BIAO * 5, GHbasepoint.Y + NUMfx * BIAO * 3, 0))
                    Textmtext.TextHeight = BIAO * 2
                    Textmtext.Contents = TXvalue
                    Textmtext.Attachment = AttachmentPoint.MiddleCenter
                    Textmtext.ColorIndex = 2
                    acBlkTblRec.AppendEntity(Textmtext)
                    trans.AddNewlyCreatedDBObject(Textmtext, True)
                    ' minpointHBD is lowered to this label's X, so it records the leftmost extent.
                    If itext.Location.X < minpointHBD Then
                        minpointHBD = itext.Location.X
                    End If
                End If
                ' When Num is set, a combined label is drawn for every group at the left leg of
                ' the profile.
                If CBool(Num) Then
                    Dim XHBD1 As Point3d = New Point3d((HBDpt1.StartPoint.X + HBDpt1.EndPoint.X) / 2, (HBDpt1.StartPoint.Y + HBDpt1.EndPoint.Y) / 2, 0)
                    Dim numtext As MText = New MText
                    numtext.Location = (New Point3d(XHBD1.X + NumberHeight * 3, XHBD1.Y, 0))
                    numtext.TextHeight = NumberHeight
                    ' The text joins the Numst prefix with NUMHBDC, then " & ", then the prefix
                    ' with TXvalue.
                    numtext.Contents = Numst & NUMHBDC & " & " & Numst & TXvalue
                    numtext.Attachment = AttachmentPoint.MiddleCenter
                    numtext.ColorIndex = 2
                    acBlkTblRec.AppendEntity(numtext)
                    trans.AddNewlyCreatedDBObject(numtext, True)
                End If

                '输出对称路径的最后一步  绘制路径上的样条
                Dim stcutDIRarc As List(Of Point3d) = getpt_st(ARCpt, routePT, poly, stFDag, st, LSTden) '起始点
                ' Both lists are requested for every group, even when stfd or enfd is off. The
                ' start result is used as absolute points and the end result as offsets from
                ' QDstartpt.
                Dim encutDIRarc As List(Of Point3d) = getpt_en(ARCpt, routePT, poly, enFDag, en, LSTdenC)  '终止点
                '布局点也添加上
                If stfd = True Then  '添加起始线
                    ' Start extension: a spline through LSTden, a spline through the cut points,
                    ' and two lines joining their first points and their last points, which close
                    ' the outline.
                    Dim JXSydC As Point3dCollection = New Point3dCollection
                    For Each JXgc As Point3d In LSTden
                        JXSydC.Add(JXgc)
                    Next
                    Using acSpl As Spline = New Spline(JXSydC, 0, 0)
                        acSpl.Layer = Sheet_Metal.layerName1
                        If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                            acSpl.ColorIndex = Sheet_Metal.acColor_JG
                            acSpl.Linetype = "Continuous" '线型
                        End If
                        acBlkTblRec.AppendEntity(acSpl)
                        trans.AddNewlyCreatedDBObject(acSpl, True)
                    End Using
                    '结束端2
                    Dim SydC As Point3dCollection = New Point3dCollection
                    For Each gc As Point3d In stcutDIRarc
                        SydC.Add(gc)
                    Next
                    Using acSpl As Spline = New Spline(SydC, 0, 0)
                        acSpl.Layer = Sheet_Metal.layerName1
                        If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                            acSpl.ColorIndex = Sheet_Metal.acColor_JG
                            acSpl.Linetype = "Continuous" '线型
                        End If
                        acBlkTblRec.AppendEntity(acSpl)
                        trans.AddNewlyCreatedDBObject(acSpl, True)
                    End Using
                    ' LSTden and stcutDIRarc must both be non-empty for these indexes.
                    Dim gc1 As Point3d = LSTden(0)
                    Dim ABSgc1 As Point3d = stcutDIRarc(0)
                    Dim LN As Line = New Line(gc1, ABSgc1)
                    LN.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                        LN.ColorIndex = Sheet_Metal.acColor_JG
                        LN.Linetype = "Continuous" '线型
                    End If
                    acBlkTblRec.AppendEntity(LN)
                    trans.AddNewlyCreatedDBObject(LN, True)
                    '尾端连接线
                    Dim Agc1 As Point3d = LSTden(LSTden.Count - 1)
                    Dim ABSgc2 As Point3d = stcutDIRarc(stcutDIRarc.Count - 1)
                    Dim LN2 As Line = New Line(Agc1, ABSgc2)
                    LN2.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                        LN2.ColorIndex = Sheet_Metal.acColor_JG
                        LN2.Linetype = "Continuous" '线型
                    End If
                    acBlkTblRec.AppendEntity(LN2)
                    trans.AddNewlyCreatedDBObject(LN2, True)
                End If
                If enfd = True Then  '添加终止线
                    ' QDstartpt is now one pitch past the group's last piece, so the end extension
                    ' is drawn in that next slot, using the left outline as offsets.
                    Dim JXSydC As Point3dCollection = New Point3dCollection
                    For Each JXgc As Point3d In LSTdenC
                        JXSydC.Add(New Point3d(QDstartpt.X + JXgc.X, QDstartpt.Y + JXgc.Y, 0))
                    Next
                    Using acSpl As Spline = New Spline(JXSydC, 0, 0)
                        acSpl.Layer = Sheet_Metal.layerName1
                        If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                            acSpl.ColorIndex = Sheet_Metal.acColor_JG
                            acSpl.Linetype = "Continuous" '线型
                        End If
                        acBlkTblRec.AppendEntity(acSpl)
                        trans.AddNewlyCreatedDBObject(acSpl, True)
                    End Using
                    '结束端2
                    Dim SydC As Point3dCollection = New Point3dCollection
                    For Each gc As Point3d In encutDIRarc
                        ' The end cut points are offsets and get the same origin added.
                        SydC.Add(New Point3d(QDstartpt.X + gc.X, QDstartpt.Y + gc.Y, 0))
                    Next
                    Using acSpl As Spline = New Spline(SydC, 0, 0)
                        acSpl.Layer = Sheet_Metal.layerName1
                        If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                            acSpl.ColorIndex = Sheet_Metal.acColor_JG
                            acSpl.Linetype = "Continuous" '线型
                        End If
                        acBlkTblRec.AppendEntity(acSpl)
                        trans.AddNewlyCreatedDBObject(acSpl, True)
                    End Using
                    ' The closing lines join the first and last points of the outline and of the
                    ' cut curve, after both are moved to the origin.
                    Dim gc1 As Point3d = New Point3d(QDstartpt.X + LSTdenC(0).X, QDstartpt.Y + LSTdenC(0).Y, 0)
                    Dim ABSgc1 As Point3d = New Point3d(QDstartpt.X + encutDIRarc(0).X, QDstartpt.Y + encutDIRarc(0).Y, 0)
                    Dim LN As Line = New Line(gc1, ABSgc1)
                    LN.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                        LN.ColorIndex = Sheet_Metal.acColor_JG
                        LN.Linetype = "Continuous" '线型
                    End If
                    acBlkTblRec.AppendEntity(LN)
                    trans.AddNewlyCreatedDBObject(LN, True)
                    '尾端连接线
                    Dim Agc1 As Point3d = New Point3d(QDstartpt.X + LSTdenC(LSTdenC.Count - 1).X, QDstartpt.Y + LSTdenC(LSTdenC.Count - 1).Y, 0)
                    Dim ABSgc2 As Point3d = New Point3d(QDstartpt.X + encutDIRarc(encutDIRarc.Count - 1).X, QDstartpt.Y + encutDIRarc(encutDIRarc.Count - 1).Y, 0)
                    Dim LN2 As Line = New Line(Agc1, ABSgc2)
                    LN2.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then '颜色不读取层设置的话 就设置为期望的指定颜色
                        LN2.ColorIndex = Sheet_Metal.acColor_JG
                        LN2.Linetype = "Continuous" '线型
                    End If
                    acBlkTblRec.AppendEntity(LN2)
                    trans.AddNewlyCreatedDBObject(LN2, True)
                End If

                '标注尺寸   长度尺寸  水平
                If INHDB = 1 Then ' 出图为正向头
                    ' The bend depth is GHbasepoint.Y + HBDH in both the four-vertex and the
                    ' six-vertex profile.
                    MAXstLSTlenth = GHbasepoint.Y + HBDH
                End If
                ' One vertical bound is swapped for the bend depth, so the vertical dimension runs
                ' from the closed side to the bend bottom.
                If INHDB = 2 Then ' 出图为负向头
                    MAXSTstLSTlenth = GHbasepoint.Y + HBDH
                End If
                ' Rotation stays 0, so this measures the X span from GHbasepoint to GHendpoint
                ' (first and last vertex), without the widened legs. Its text is centred between
                ' the first and the last vertex.
                Dim Ddis1 As RotatedDimension = New RotatedDimension  '竖标注  建议加到后面 防止遮挡标注
                ' The dimension style and layer are applied first; text size, arrow size and
                ' extension values are then set from BIAO.
                Sheet_Metal.GETdimStyle_Layer(Ddis1, trans, db, 1)
                Ddis1.Dimtxt = BIAO
                Ddis1.XLine1Point = HBDpt.GetPoint3dAt(0)
                Ddis1.XLine2Point = HBDpt.GetPoint3dAt(HBDpt.NumberOfVertices - 1)
                ' The text is raised two text heights above MAXSTstLSTlenth.
                Ddis1.TextPosition = New Point3d(HBDpt.GetPoint3dAt(0).X + (HBDpt.GetPoint3dAt(HBDpt.NumberOfVertices - 1).X - HBDpt.GetPoint3dAt(0).X) / 2, MAXSTstLSTlenth + Ddis1.Dimtxt * 2, 0)
                Ddis1.DimLinePoint = HBDpt.GetPoint3dAt(0)
                Ddis1.Dimasz = Ddis1.Dimtxt / 2
                Ddis1.Dimexe = Ddis1.Dimtxt
                Ddis1.Dimexo = Ddis1.Dimtxt
                Ddis1.Layer = Sheet_Metal.layerName3
                acBlkTblRec.AppendEntity(Ddis1)
                trans.AddNewlyCreatedDBObject(Ddis1, True)

                ' Vertical dimension with text two thirds of BIAO.
                Dim Ddis As RotatedDimension = New RotatedDimension  '竖标注  建议加到后面 防止遮挡标注
                Sheet_Metal.GETdimStyle_Layer(Ddis, trans, db, 1)
                Ddis.Dimtxt = BIAO / 1.5
                ' Its X is that of vertex 1, which is the widened leg in the six-vertex profile
                ' and GHbasepoint.X otherwise.
                Ddis.XLine1Point = New Point3d(HBDpt.GetPoint3dAt(1).X, MAXSTstLSTlenth, 0)
                Ddis.XLine2Point = New Point3d(HBDpt.GetPoint3dAt(1).X, MAXstLSTlenth, 0)
                ' The text is centred between the two Y bounds, two text heights left of the
                ' profile start.
                Ddis.TextPosition = New Point3d(HBDpt.GetPoint3dAt(0).X - Ddis.Dimtxt * 2, MAXstLSTlenth + (MAXSTstLSTlenth - MAXstLSTlenth) / 2, 0)
                Ddis.DimLinePoint = HBDpt.GetPoint3dAt(0)
                Ddis.Dimasz = Ddis.Dimtxt / 2
                Ddis.Dimexe = Ddis.Dimtxt
                Ddis.Dimexo = Ddis.Dimtxt
                Ddis.Layer = Sheet_Metal.layerName3
                ' A rotation of 90 degrees makes it measure the Y distance between the two
                ' extension points.
                Ddis.Rotation = Math.PI / 2
                acBlkTblRec.AppendEntity(Ddis)
                trans.AddNewlyCreatedDBObject(Ddis, True)

                '多个版面之间的距离
                QDstartpt = New Point3d(QDstartpt.X + 10 + Ddis.Dimtxt * 4, QDstartpt.Y, 0)
            Next

            ' Committing keeps every entity added to model space for all groups; for the caller,
            ' ARCstartpoint, minpointHBD and maxpointHBD now hold their final values.
            trans.Commit()
        End Using
    End Sub

End Class
