' Draws a row of base sections along chosen segments of one polyline, then the end ports, the
' upper and lower openings for each segment, and a closing slot outline, all into the given block
' table record inside the caller's transaction. First it loops over the vertex indices in p1st and
' calls base for each segment. Each section is placed by moving the start point half a segment
' length plus the section's side CC value, and the returned entities and dimensions are appended.
' The AllStpt records collected this way feed Left, right, up and lower through Open objects,
' whose angle data comes from GETallADT or is carried from one joint to the next. The line lists
' those members fill are joined at shared corners and regrouped into four-entry lists, from which
' NOSlot, REC, ARC or REC_P builds the outline that Slot selects. The "正横" and "负横" values of
' poly1_direction mirror the layout: they swap which end of p1st is leftmost and which line
' indices meet at each joint.
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager

Imports Microsoft.VisualBasic.FileIO


Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Geometry.Matrix3d
Imports System.Drawing.Imaging
Imports System.Web.UI
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Globalization.CultureInfo
Imports hdm

Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Colors

Imports AcadB = Autodesk.AutoCAD.Interop.Application
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Newbox

    ''' <summary>
    ''' p1st must hold at least one vertex index, because p1st(0) and allds_P1stP2(0) are read
    ''' unconditionally after the first loop. Each index and the index after it must be valid
    ''' vertices of TWpoly.outside1. For every entry except the last, the index two further on is
    ''' read as well. A poly1_direction other than "正横" or "负横" skips all placement shifts, port
    ''' drawing and per-segment openings.
    ''' </summary>
    Private Sub p1stopen(ByVal Startpoint As Point3d, ByVal p1st As List(Of Integer), ByVal TWpoly As TWpoly, ByVal TWpoly_RP As TWpoly, ByVal poly2_length As Double, ByVal poly1_direction As String, ByVal poly2_direction As String, ByVal poly1_startpoint As Integer, ByVal poly2_startpoint As Integer, ByVal Quadrant As Integer, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, ByVal db As Database, ByVal ALLtmn As TMN)

        Dim v3RP As New List(Of Rept)

        Dim poly1_out1 As Polyline = TWpoly.outside1
        Dim poly1_out2 As Polyline = TWpoly.outside2
        Dim poly1_back1 As Polyline = TWpoly.back1
        Dim poly1_back2 As Polyline = TWpoly.back2

        Dim poly2_out1 As Polyline = TWpoly_RP.outside1
        Dim poly2_out2 As Polyline = TWpoly_RP.outside2
        Dim poly2_back1 As Polyline = TWpoly_RP.back1
        Dim poly2_back2 As Polyline = TWpoly_RP.back2

        ' Filled from the Minbaseplate and Maxbaseplate members right after base runs for an end
        ' section; only the Slot 3 outline (REC_P) reads them.
        Dim Maxbaseplategg, Minbaseplategg As New Point3d

        Dim alle As New List(Of Entity)


        Dim allds_P1stP2 As New List(Of AllStpt)

        Dim PLstartpoint As Point3d = Startpoint
        Dim up_baseplate, Transition As Double

        Dim havedimension As Boolean = True



        '通过两个折线起点跨度算出坐标最小值
        Dim minx As Double

        ' Starting at Double.MaxValue means the first segment length always replaces it.
        minx = Double.MaxValue


        For I = 0 To p1st.Count - 1

            Dim TW As New Line(TWpoly.outside1.GetPoint3dAt(p1st(I)), TWpoly.outside1.GetPoint3dAt(p1st(I) + 1))
            Dim TWy = TW.Length
            If minx > TWy Then
                minx = TWy
            End If
        Next
        ' The offset passed to every base call is one tenth of the larger of the shortest selected
        ' segment and poly2_length. For example, segments of 300 and 500 with poly2_length 400
        ' give Max(300, 400) / 10 = 40.
        Dim offset As Double = Math.Max(minx, poly2_length) / 10


        '输入基座上中下  
        For I = 0 To p1st.Count - 1
            Dim TW As New Line(TWpoly.outside1.GetPoint3dAt(p1st(I)), TWpoly.outside1.GetPoint3dAt(p1st(I) + 1))
            Dim TWy = TW.Length
            ' Placement runs in two steps. After each base call the point moves by half that
            ' segment plus its side CC; before the next call it moves by half the next segment
            ' plus the same CC again, held in up_baseplate. With lengths 100 and 200 and CC 10,
            ' the second section starts 50 + 10 + 100 + 10 = 170 further along.
            If I > 0 Then
                If poly1_direction = "正横" Then
                    PLstartpoint = New Point3d(PLstartpoint.X + TWy / 2 + up_baseplate, PLstartpoint.Y, 0)
                End If

                If poly1_direction = "负横" Then
                    PLstartpoint = New Point3d(PLstartpoint.X - TWy / 2 - up_baseplate, PLstartpoint.Y, 0)
                End If

            End If
            Dim allds As AllStpt
            Dim alldimspot As New List(Of RotatedDimension)
            ' base returns the section's entities and also fills allds and alldimspot, which are
            ' used below, so allds must be read only after this call.
            alle = Me.base(poly1_direction, poly2_direction, PLstartpoint, TWy, poly2_length, Quadrant, TWpoly, TWpoly_RP, p1st(I), poly2_startpoint, offset, allds, alldimspot)

            If poly1_direction = "正横" Then
                PLstartpoint = New Point3d(PLstartpoint.X + TWy / 2 + allds.right.CC, PLstartpoint.Y, 0)
                up_baseplate = allds.right.CC
                ' For every section except the last, the final entity of the returned list is
                ' dropped before appending. One entity is dropped when SM.NOpc is False, two when
                ' it is True.
                If SM.NOpc = False Then
                    If I < p1st.Count - 1 Then
                        alle.Remove(alle(alle.Count - 1))
                    End If
                Else
                    If I < p1st.Count - 1 Then
                        alle.Remove(alle(alle.Count - 1))

                    End If
                    If I < p1st.Count - 1 Then
                        alle.Remove(alle(alle.Count - 1))

                    End If
                End If
                ' With "正横" the first section supplies the minimum extreme and the last section
                ' supplies the maximum.
                If I = 0 Then
                    Minbaseplategg = Minbaseplate
                End If
                If I = p1st.Count - 1 Then
                    Maxbaseplategg = Maxbaseplate
                End If
            End If

            ' Mirrored removal: the entity second from the end is dropped, or, when SM.NOpc is
            ' True, the entity third from the end is dropped twice. Because the list shrinks after
            ' the first removal, the second removal takes what was originally fourth from the end.
            If poly1_direction = "负横" Then
                PLstartpoint = New Point3d(PLstartpoint.X - TWy / 2 - allds.left.CC, PLstartpoint.Y, 0)
                up_baseplate = allds.left.CC
                If SM.NOpc = False Then
                    If I < p1st.Count - 1 Then
                        alle.Remove(alle(alle.Count - 2))
                    End If
                Else
                    If I < p1st.Count - 1 Then
                        alle.Remove(alle(alle.Count - 3))
                    End If
                    If I < p1st.Count - 1 Then
                        alle.Remove(alle(alle.Count - 3))

                    End If
                End If
                ' Here the roles swap: the first section supplies the maximum extreme and the last
                ' supplies the minimum.
                If I = 0 Then Maxbaseplategg = Maxbaseplate
                If I = p1st.Count - 1 Then Minbaseplategg = Minbaseplate

            End If
            ' Each entity is appended to the block table record first and then registered with the
            ' transaction, so it is committed or rolled back together with the caller's other
            ' changes.
            For Each en As Entity In alle
                acBlkTblRec.AppendEntity(en)
                trans.AddNewlyCreatedDBObject(en, True)
            Next

            ' Dimensions get their style and layer through SM.GETdimStyle_Layer before being
            ' appended, the same way as the entities above.
            For Each rd As RotatedDimension In alldimspot
                SM.GETdimStyle_Layer(rd, trans, db, 2)
                acBlkTblRec.AppendEntity(rd)
                trans.AddNewlyCreatedDBObject(rd, True)
            Next
            ' allds is added even for a direction that matched neither branch, so the list always
            ' ends with one record per p1st entry.
            allds_P1stP2.Add(allds)
        Next

        Dim gjAng_P1stP2, gjAng_P1stP2_RP As New AngelDT
        Dim gjAng_P2stP1, gjAng_P2stP1_RP As New AngelDT
        ' Joint angle data for both sides at both ends of the run is computed once, from the first
        ' selected vertex, poly2_startpoint and the number of sections.
        Call GETallADT(gjAng_P1stP2, gjAng_P1stP2_RP, gjAng_P2stP1, gjAng_P2stP1_RP, poly1_out1, poly1_out2, poly2_out1, poly2_out2, p1st(0), poly2_startpoint, poly1_direction, poly2_direction, Quadrant, p1st.Count, 1)

        Dim L_line_Origin, R_line_Origin, draw_DJ_ON_UB_Origin, draw_DJ_ON_DB_Origin As New List(Of Line)
        Dim Lplpoint_Origin As New List(Of Point3d)
        Dim Rplpoint_Origin As New List(Of Point3d)
        Dim Lframeplatepoint_Origin As New List(Of Point3d)
        Dim Rframeplatepoint_Origin As New List(Of Point3d)


        ' The outer plate points sit one CC beyond the left edge of the leftmost section and the
        ' right edge of the rightmost section. With "正横" these are sections 0 and Count-1; with
        ' "负横" they are reversed.
        If poly1_direction = "正横" Then
            Lplpoint_Origin.Add(New Point3d(allds_P1stP2(0).left.st.X - allds_P1stP2(0).left.CC,
                                            allds_P1stP2(0).left.st.Y, 0))
            Rplpoint_Origin.Add(New Point3d(allds_P1stP2(allds_P1stP2.Count - 1).right.st.X + allds_P1stP2(allds_P1stP2.Count - 1).right.CC,
                                            allds_P1stP2(allds_P1stP2.Count - 1).right.st.Y, 0))
        End If

        If poly1_direction = "负横" Then
            Lplpoint_Origin.Add(New Point3d(allds_P1stP2(allds_P1stP2.Count - 1).left.st.X - allds_P1stP2(allds_P1stP2.Count - 1).left.CC,
                                            allds_P1stP2(allds_P1stP2.Count - 1).left.st.Y, 0))
            Rplpoint_Origin.Add(New Point3d(allds_P1stP2(0).right.st.X + allds_P1stP2(0).right.CC,
                                            allds_P1stP2(0).right.st.Y, 0))
        End If

        ' The frame plate points come from the section at index GetMiddleValue(Count) - 1: one CC
        ' above its up start point and one CC below its lower start point.
        Lframeplatepoint_Origin.Add(New Point3d(allds_P1stP2(GetMiddleValue(allds_P1stP2.Count) - 1).up.st.X,
                                            allds_P1stP2(GetMiddleValue(allds_P1stP2.Count) - 1).up.st.Y + allds_P1stP2(GetMiddleValue(allds_P1stP2.Count) - 1).up.CC, 0))

        Rframeplatepoint_Origin.Add(New Point3d(allds_P1stP2(GetMiddleValue(allds_P1stP2.Count) - 1).lower.st.X,
                                            allds_P1stP2(GetMiddleValue(allds_P1stP2.Count) - 1).lower.st.Y - allds_P1stP2(GetMiddleValue(allds_P1stP2.Count) - 1).lower.CC, 0))

        Dim pld_UB, pld_DB As New List(Of Line)
        '左右端口钢甲
        Dim L_KTcat As Integer = 3
        Dim R_KTcat As Integer = 3
        ' Both port categories start at 3; getLRcat receives them together with poly2_direction,
        ' poly2_startpoint and TWpoly before they are handed to Left and right.
        Call getLRcat(poly2_direction, poly2_startpoint, TWpoly, L_KTcat, R_KTcat)

        ' The left port uses the P1stP2 angle data and the left CC of the leftmost section; the
        ' right port uses the _RP data and the right CC of the rightmost section. Both are sized
        ' by poly2_length.
        If poly1_direction = "正横" Then
            Dim L_port As New Open(Me, gjAng_P1stP2, poly2_length, allds_P1stP2(0).left.CC, ALLtmn.Ltmn)
            Dim R_port As New Open(Me, gjAng_P1stP2_RP, poly2_length, allds_P1stP2(p1st.Count - 1).right.CC, ALLtmn.Rtmn)
            Me.Left(poly1_direction, allds_P1stP2(0), L_port, TWpoly, TWpoly_RP,
                        p1st(0), acBlkTblRec, trans, L_line_Origin, Lplpoint_Origin, L_KTcat)
            Me.right(poly1_direction, allds_P1stP2(p1st.Count - 1), R_port, TWpoly, TWpoly_RP,
                            p1st(p1st.Count - 1), acBlkTblRec, trans, R_line_Origin, Rplpoint_Origin, R_KTcat)
        End If

        If poly1_direction = "负横" Then
            Dim L_port As New Open(Me, gjAng_P1stP2, poly2_length, allds_P1stP2(p1st.Count - 1).left.CC, ALLtmn.Ltmn)
            Dim R_port As New Open(Me, gjAng_P1stP2_RP, poly2_length, allds_P1stP2(0).right.CC, ALLtmn.Rtmn)

            Me.Left(poly1_direction, allds_P1stP2(p1st.Count - 1), L_port, TWpoly, TWpoly_RP,
                        p1st(p1st.Count - 1), acBlkTblRec, trans, L_line_Origin, Lplpoint_Origin, L_KTcat)
            Me.right(poly1_direction, allds_P1stP2(0), R_port, TWpoly, TWpoly_RP,
                            p1st(0), acBlkTblRec, trans, R_line_Origin, Rplpoint_Origin, R_KTcat)
        End If

        ' pdf compares the poly2_startpoint segment on outside2 with the one on back2.
        Dim Ppd As New Line(TWpoly.outside2.GetPoint3dAt(poly2_startpoint), TWpoly.outside2.GetPoint3dAt(poly2_startpoint + 1))
        Dim Pcd As New Line(TWpoly.back2.GetPoint3dAt(poly2_startpoint), TWpoly.back2.GetPoint3dAt(poly2_startpoint + 1))
        Dim pdf As Integer

        ' When outside2 is longer, pdf is 4 if its segment starts to the right of back2's segment
        ' and 3 if it starts to the left; when it is shorter, the values are reversed. Equal
        ' lengths or equal start X leave pdf at 0.
        If Ppd.Length > Pcd.Length Then
            If Ppd.StartPoint.X > Pcd.StartPoint.X Then
                pdf = 4
            End If
            If Ppd.StartPoint.X < Pcd.StartPoint.X Then
                pdf = 3
            End If
        End If

        If Ppd.Length < Pcd.Length Then
            If Ppd.StartPoint.X > Pcd.StartPoint.X Then
                pdf = 3
            End If
            If Ppd.StartPoint.X < Pcd.StartPoint.X Then
                pdf = 4
            End If
        End If

        Dim L_line, R_line As Line

        ' Locals declared with Dim and no initializer inside this loop keep their values from one
        ' iteration to the next in Visual Basic. The code relies on that to carry joint angles
        ' forward to the next segment.
        For i = 0 To p1st.Count - 1
            Dim ASAngle, BSAngle, ASAngle_P2stP1, BSAngle_P2stP1, ext_angle As Double
            Dim QAngleS_P1stP2, QAngleE_P1stP2, QAngleS_P2stP1, QAngleE_P2stP1 As Integer
            Dim ext_dir As String
            Dim ptin As Point3d = TWpoly.outside1.GetPoint3dAt(p1st(i))
            Dim ptin2 As Point3d = TWpoly.outside1.GetPoint3dAt(p1st(i) + 1)

            ' The joint angle comes from three consecutive outside1 vertices and is turned into
            ' (180 - angle) / 2. For example, 90 gives 45 and 120 gives 30. On the last segment it
            ' is not recomputed and is not used.
            If i < p1st.Count - 1 Then
                Dim ptin3 As Point3d = TWpoly.outside1.GetPoint3dAt(p1st(i) + 2)
                SM.direction(ptin, ptin2, ptin3, ext_angle, ext_dir)
                ext_angle = (180 - ext_angle) / 2
            End If

            Dim pd As New Line(ptin, ptin2)
            ' Under "正横", the P1stP2 values describe a segment's far end. Interior joints use pdf
            ' with the halved joint angle, and the last segment uses the GETallADT end data.
            If poly1_direction = "正横" Then
                If i < p1st.Count - 1 Then

                    QAngleS_P1stP2 = pdf
                    QAngleE_P1stP2 = pdf

                    ASAngle = ext_angle
                    BSAngle = ext_angle
                Else

                    ' Angle1 and Angle2 are in radians; dividing by π/180 turns them into degrees
                    ' to match ext_angle.
                    QAngleS_P1stP2 = CInt(gjAng_P2stP1.DT1)
                    QAngleE_P1stP2 = CInt(gjAng_P2stP1_RP.DT1)

                    ASAngle = gjAng_P2stP1.Angle1 / 0.0174532925199433
                    BSAngle = gjAng_P2stP1_RP.Angle1 / 0.0174532925199433


                End If


                ' Only the first segment reads its near-end data from GETallADT; later segments
                ' inherit it from the previous segment's far end at the bottom of this branch.
                If i = 0 Then
                    QAngleS_P2stP1 = CInt(gjAng_P2stP1.DT2)
                    QAngleE_P2stP1 = CInt(gjAng_P2stP1_RP.DT2)

                    ASAngle_P2stP1 = gjAng_P2stP1.Angle2 / 0.0174532925199433
                    BSAngle_P2stP1 = gjAng_P2stP1_RP.Angle2 / 0.0174532925199433

                End If

                Dim gjAng_P1stP2P As New AngelDT(ASAngle, ASAngle_P2stP1, QAngleS_P1stP2, QAngleS_P2stP1)
                Dim gjAng_P2stP1P As New AngelDT(BSAngle, BSAngle_P2stP1, QAngleE_P1stP2, QAngleE_P2stP1)

                Dim Up_baseopen As New Open(Me, gjAng_P1stP2P, pd.Length, allds_P1stP2(i).up.CC, ALLtmn.Utmn)
                Dim DB_baseopen As New Open(Me, gjAng_P2stP1P, pd.Length, allds_P1stP2(i).lower.CC, ALLtmn.Dtmn)

                draw_DJ_ON_UB_Origin.Clear()
                draw_DJ_ON_DB_Origin.Clear()
                ' caseI tells up and lower where the segment sits: 2 for the first, 1 for the
                ' last, 0 otherwise. A single segment gets 1, because the last test overwrites the
                ' first.
                Dim caseI As Integer = 0
                If i = 0 Then
                    caseI = 2
                End If
                If i = p1st.Count - 1 Then
                    caseI = 1
                End If
                Me.up(poly2_direction, allds_P1stP2(i), Up_baseopen, TWpoly, TWpoly_RP,
                              poly2_startpoint, acBlkTblRec, trans, draw_DJ_ON_UB_Origin, Lframeplatepoint_Origin, caseI)
                Me.lower(poly2_direction, allds_P1stP2(i), DB_baseopen, TWpoly, TWpoly_RP,
                         poly2_startpoint, acBlkTblRec, trans, draw_DJ_ON_DB_Origin, Rframeplatepoint_Origin, caseI)
                If i > 0 Then
                    If JTSlot = True Then


                        If draw_DJ_ON_UB_Origin.Count > 0 Then
                            Dim pta_JG_UB = CalculateExtendedIntersection(draw_DJ_ON_UB_Origin(3), L_line)
                            Dim pts_JG_UB As Arc = CreateCenteredArc(pta_JG_UB, draw_DJ_ON_UB_Origin(3), L_line, 1)
                            pts_JG_UB.Layer = SM.layerName1
                            pts_JG_UB.ColorIndex = SM.acColor_JG
                            acBlkTblRec.AppendEntity(pts_JG_UB)
                            trans.AddNewlyCreatedDBObject(pts_JG_UB, True)
                        End If

                        If draw_DJ_ON_DB_Origin.Count > 0 Then
                            Dim pta_JG_DB = CalculateExtendedIntersection(draw_DJ_ON_DB_Origin(3), R_line)
                            Dim pts_JG_DB As Arc = CreateCenteredArc(pta_JG_DB, draw_DJ_ON_DB_Origin(3), R_line, 2)
                            pts_JG_DB.Layer = SM.layerName1
                            pts_JG_DB.ColorIndex = SM.acColor_JG
                            acBlkTblRec.AppendEntity(pts_JG_DB)
                            trans.AddNewlyCreatedDBObject(pts_JG_DB, True)
                        End If
                    Else
                        ' Both lists must be non-empty, because both corners are adjusted
                        ' together. L_line and R_line are the previous segment's line objects, so
                        ' their start points are changed in place.
                        If draw_DJ_ON_UB_Origin.Count > 0 And draw_DJ_ON_DB_Origin.Count > 0 Then
                            Dim pta_JG_UB = CalculateExtendedIntersection(draw_DJ_ON_UB_Origin(3), L_line)
                            Dim pta_JG_DB = CalculateExtendedIntersection(draw_DJ_ON_DB_Origin(3), R_line)

                            draw_DJ_ON_UB_Origin(3).StartPoint = pta_JG_UB
                            L_line.StartPoint = pta_JG_UB

                            draw_DJ_ON_DB_Origin(3).StartPoint = pta_JG_DB
                            R_line.StartPoint = pta_JG_DB

                        End If

                    End If

                End If
                If i = 0 Then
                    If draw_DJ_ON_UB_Origin.Count > 0 Then pld_UB.Add(draw_DJ_ON_UB_Origin(1))
                    If draw_DJ_ON_UB_Origin.Count > 0 Then pld_UB.Add(draw_DJ_ON_UB_Origin(3))

                    If draw_DJ_ON_DB_Origin.Count > 0 Then pld_DB.Add(draw_DJ_ON_DB_Origin(1))
                    If draw_DJ_ON_DB_Origin.Count > 0 Then pld_DB.Add(draw_DJ_ON_DB_Origin(3))

                End If
                If i = p1st.Count - 1 Then
                    If draw_DJ_ON_UB_Origin.Count > 0 Then pld_UB.Add(draw_DJ_ON_UB_Origin(0))
                    If draw_DJ_ON_UB_Origin.Count > 0 Then pld_UB.Add(draw_DJ_ON_UB_Origin(2))

                    If draw_DJ_ON_DB_Origin.Count > 0 Then pld_DB.Add(draw_DJ_ON_DB_Origin(0))
                    If draw_DJ_ON_DB_Origin.Count > 0 Then pld_DB.Add(draw_DJ_ON_DB_Origin(2))

                End If

                ' Copying this segment's far-end angles into the near-end variables makes the next
                ' segment start with the same joint angle.
                QAngleS_P2stP1 = QAngleS_P1stP2
                QAngleE_P2stP1 = QAngleE_P1stP2

                ASAngle_P2stP1 = ASAngle
                BSAngle_P2stP1 = BSAngle

                If draw_DJ_ON_UB_Origin.Count > 0 Then L_line = draw_DJ_ON_UB_Origin(2)
                If draw_DJ_ON_DB_Origin.Count > 0 Then R_line = draw_DJ_ON_DB_Origin(2)




            End If

            '负横
            If poly1_direction = "负横" Then
                ' The "负横" case mirrors the above: interior joints set the P2stP1 side from pdf
                ' and the joint angle, and the last segment reads DT2 and Angle2.
                If i < p1st.Count - 1 Then
                    QAngleS_P2stP1 = pdf
                    QAngleE_P2stP1 = pdf
                    ASAngle_P2stP1 = ext_angle

                    BSAngle_P2stP1 = ext_angle
                Else

                    QAngleS_P2stP1 = CInt(gjAng_P2stP1.DT2)
                    QAngleE_P2stP1 = CInt(gjAng_P2stP1_RP.DT2)

                    ASAngle_P2stP1 = gjAng_P2stP1.Angle2 / 0.0174532925199433
                    BSAngle_P2stP1 = gjAng_P2stP1_RP.Angle2 / 0.0174532925199433

                End If

                If i = 0 Then
                    QAngleS_P1stP2 = CInt(gjAng_P2stP1.DT1)
                    QAngleE_P1stP2 = CInt(gjAng_P2stP1_RP.DT1)

                    ASAngle = gjAng_P2stP1.Angle1 / 0.0174532925199433
                    BSAngle = gjAng_P2stP1_RP.Angle1 / 0.0174532925199433


                End If


                Dim gjAng_P1stP2P As New AngelDT(ASAngle, ASAngle_P2stP1, QAngleS_P1stP2, QAngleS_P2stP1)
                Dim gjAng_P2stP1P As New AngelDT(BSAngle, BSAngle_P2stP1, QAngleE_P1stP2, QAngleE_P2stP1)

                Dim Up_baseopen As New Open(Me, gjAng_P1stP2P, pd.Length, allds_P1stP2(i).up.CC, ALLtmn.Utmn)
                Dim DB_baseopen As New Open(Me, gjAng_P2stP1P, pd.Length, allds_P1stP2(i).lower.CC, ALLtmn.Dtmn)

                draw_DJ_ON_UB_Origin.Clear()
                draw_DJ_ON_DB_Origin.Clear()
                Dim caseI As Integer = 0
                ' caseI is reversed here: 1 for the first segment, 2 for the last. A single
                ' segment gets 2.
                If i = 0 Then caseI = 1
                If i = p1st.Count - 1 Then caseI = 2
                Me.up(poly2_direction, allds_P1stP2(i), Up_baseopen, TWpoly, TWpoly_RP,
                              poly2_startpoint, acBlkTblRec, trans, draw_DJ_ON_UB_Origin, Lframeplatepoint_Origin, caseI)
                Me.lower(poly2_direction, allds_P1stP2(i), DB_baseopen, TWpoly, TWpoly_RP,
                         poly2_startpoint, acBlkTblRec, trans, draw_DJ_ON_DB_Origin, Rframeplatepoint_Origin, caseI)
                If i > 0 Then
                    If JTSlot = True Then


                        If draw_DJ_ON_UB_Origin.Count > 0 Then
                            Dim pta_JG_UB = CalculateExtendedIntersection(draw_DJ_ON_UB_Origin(2), L_line)
                            Dim pts_JG_UB As Arc = CreateCenteredArc(pta_JG_UB, draw_DJ_ON_UB_Origin(2), L_line, 2)
                            pts_JG_UB.Layer = SM.layerName1
                            pts_JG_UB.ColorIndex = SM.acColor_JG
                            acBlkTblRec.AppendEntity(pts_JG_UB)
                            trans.AddNewlyCreatedDBObject(pts_JG_UB, True)
                        End If

                        If draw_DJ_ON_DB_Origin.Count > 0 Then
                            Dim pta_JG_DB = CalculateExtendedIntersection(draw_DJ_ON_DB_Origin(2), R_line)
                            Dim pts_JG_DB As Arc = CreateCenteredArc(pta_JG_DB, draw_DJ_ON_DB_Origin(2), R_line, 1)
                            pts_JG_DB.Layer = SM.layerName1
                            pts_JG_DB.ColorIndex = SM.acColor_JG
                            acBlkTblRec.AppendEntity(pts_JG_DB)
                            trans.AddNewlyCreatedDBObject(pts_JG_DB, True)
                        End If
                    Else
                        If draw_DJ_ON_UB_Origin.Count > 0 And draw_DJ_ON_DB_Origin.Count > 0 Then
                            Dim pta_JG_UB = CalculateExtendedIntersection(draw_DJ_ON_UB_Origin(2), L_line)
                            Dim pta_JG_DB = CalculateExtendedIntersection(draw_DJ_ON_DB_Origin(2), R_line)

                            draw_DJ_ON_UB_Origin(2).StartPoint = pta_JG_UB
                            L_line.StartPoint = pta_JG_UB

                            draw_DJ_ON_DB_Origin(2).StartPoint = pta_JG_DB
                            R_line.StartPoint = pta_JG_DB

                        End If

                    End If

                End If
                If i = 0 Then
                    If draw_DJ_ON_UB_Origin.Count > 0 Then pld_UB.Add(draw_DJ_ON_UB_Origin(0))
                    If draw_DJ_ON_UB_Origin.Count > 0 Then pld_UB.Add(draw_DJ_ON_UB_Origin(2))

                    If draw_DJ_ON_DB_Origin.Count > 0 Then pld_DB.Add(draw_DJ_ON_DB_Origin(0))
                    If draw_DJ_ON_DB_Origin.Count > 0 Then pld_DB.Add(draw_DJ_ON_DB_Origin(2))

                End If
                If i = p1st.Count - 1 Then
                    If draw_DJ_ON_UB_Origin.Count > 0 Then pld_UB.Add(draw_DJ_ON_UB_Origin(1))
                    If draw_DJ_ON_UB_Origin.Count > 0 Then pld_UB.Add(draw_DJ_ON_UB_Origin(3))
                    If draw_DJ_ON_DB_Origin.Count > 0 Then pld_DB.Add(draw_DJ_ON_DB_Origin(1))
                    If draw_DJ_ON_DB_Origin.Count > 0 Then pld_DB.Add(draw_DJ_ON_DB_Origin(3))

                End If

                ' The near-end values become the next segment's far-end values, so angles move
                ' along the run in the opposite direction.
                QAngleS_P1stP2 = QAngleS_P2stP1
                QAngleE_P1stP2 = QAngleE_P2stP1

                ASAngle = ASAngle_P2stP1
                BSAngle = BSAngle_P2stP1

                If draw_DJ_ON_UB_Origin.Count > 0 Then L_line = draw_DJ_ON_UB_Origin(3)
                If draw_DJ_ON_DB_Origin.Count > 0 Then R_line = draw_DJ_ON_DB_Origin(3)

            End If
            ' Overall dimensions are drawn once, on the first pass, after Left and right have
            ' filled the plate point lists; they use poly2_length and the middle section's W.
            If i = 0 Then
                GTdimleft(Lplpoint_Origin, poly2_length, acBlkTblRec, trans, db)
                GTdimright(Rplpoint_Origin, poly2_length, acBlkTblRec, trans, db)

                GTdimup(Lframeplatepoint_Origin, allds_P1stP2(GetMiddleValue(allds_P1stP2.Count) - 1).W, acBlkTblRec, trans, db)

                GTdimlower(Rframeplatepoint_Origin, allds_P1stP2(GetMiddleValue(allds_P1stP2.Count) - 1).W, acBlkTblRec, trans, db)

            End If
        Next


        ' The two lists are reused to hold the outer lines of the whole run in their per-segment
        ' positions 0 to 3.
        draw_DJ_ON_UB_Origin.Clear()
        draw_DJ_ON_DB_Origin.Clear()

        ' pld is [first 1, first 3, last 0, last 2]. Taking pld 2, 0, 3, 1 gives [last 0, first 1,
        ' last 2, first 3], so each position comes from the end segment that owns it.
        If poly1_direction = "正横" Then
            If pld_UB.Count > 0 Then draw_DJ_ON_UB_Origin.Add(pld_UB(2))
            If pld_UB.Count > 0 Then draw_DJ_ON_UB_Origin.Add(pld_UB(0))
            If pld_UB.Count > 0 Then draw_DJ_ON_UB_Origin.Add(pld_UB(3))
            If pld_UB.Count > 0 Then draw_DJ_ON_UB_Origin.Add(pld_UB(1))

            If pld_DB.Count > 0 Then draw_DJ_ON_DB_Origin.Add(pld_DB(2))
            If pld_DB.Count > 0 Then draw_DJ_ON_DB_Origin.Add(pld_DB(0))

            If pld_DB.Count > 0 Then draw_DJ_ON_DB_Origin.Add(pld_DB(3))
            If pld_DB.Count > 0 Then draw_DJ_ON_DB_Origin.Add(pld_DB(1))
        End If

        ' pld is [first 0, first 2, last 1, last 3]. Taking pld 0, 2, 1, 3 gives [first 0, last 1,
        ' first 2, last 3].
        If poly1_direction = "负横" Then
            If pld_UB.Count > 0 Then draw_DJ_ON_UB_Origin.Add(pld_UB(0))
            If pld_UB.Count > 0 Then draw_DJ_ON_UB_Origin.Add(pld_UB(2))
            If pld_UB.Count > 0 Then draw_DJ_ON_UB_Origin.Add(pld_UB(1))
            If pld_UB.Count > 0 Then draw_DJ_ON_UB_Origin.Add(pld_UB(3))

            If pld_DB.Count > 0 Then draw_DJ_ON_DB_Origin.Add(pld_DB(0))
            If pld_DB.Count > 0 Then draw_DJ_ON_DB_Origin.Add(pld_DB(2))

            If pld_DB.Count > 0 Then draw_DJ_ON_DB_Origin.Add(pld_DB(1))
            If pld_DB.Count > 0 Then draw_DJ_ON_DB_Origin.Add(pld_DB(3))
        End If

        ' Slot chooses the outline builder: 0 NOSlot, 1 REC, 2 ARC, 3 REC_P. Any other value draws
        ' no outline. Every result goes on SM.layerName1 with colour SM.acColor_JG.
        If Slot = 0 Then
            For Each pr As Polyline In NOSlot(L_line_Origin, R_line_Origin, draw_DJ_ON_UB_Origin, draw_DJ_ON_DB_Origin)
                pr.Layer = SM.layerName1
                pr.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(pr)
                trans.AddNewlyCreatedDBObject(pr, True)
            Next

        End If

        If Slot = 1 Then
            For Each pr As Polyline In REC(L_line_Origin, R_line_Origin, draw_DJ_ON_UB_Origin, draw_DJ_ON_DB_Origin)
                pr.Layer = SM.layerName1
                pr.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(pr)
                trans.AddNewlyCreatedDBObject(pr, True)

            Next
        End If
        If Slot = 2 Then
            For Each pr As Arc In ARC(L_line_Origin, R_line_Origin, draw_DJ_ON_UB_Origin, draw_DJ_ON_DB_Origin)
                pr.Layer = SM.layerName1
                pr.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(pr)
                trans.AddNewlyCreatedDBObject(pr, True)
            Next
        End If
        ' Only this builder also receives the extreme points captured from the end sections in the
        ' first loop.
        If Slot = 3 Then
            For Each pr As Polyline In REC_P(L_line_Origin, R_line_Origin, draw_DJ_ON_UB_Origin, draw_DJ_ON_DB_Origin, Maxbaseplategg, Minbaseplategg)

                pr.Layer = SM.layerName1
                pr.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(pr)
                trans.AddNewlyCreatedDBObject(pr, True)
            Next
        End If



    End Sub


End Class
