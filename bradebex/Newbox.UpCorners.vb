' Trims and joins the corners of AutoCAD Line entities for a partial Newbox class, and derives a
' plate thickness. Each upst or upen routine takes a reference line, a neighbouring line and a
' third line PCline. For the neighbour, Plien's end meets line's start and Nlien's start meets
' line's end. Each routine either returns a new connector Line or moves endpoints so the lines
' share a corner, then clamps PCline to the reference line's start X. Line is a reference type, so
' endpoint changes to line, Plien, Nlien and PCline are seen by the caller, while the returned
' list holds only newly created connectors. inherit copies layer, colour and linetype between
' entities, and GETTh sets the shared Thickness and RMThickness fields from two points.
Imports valrirel
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Math
Imports Autodesk.AutoCAD.Runtime


Partial Public Class Newbox

    ''' <summary>
    ''' 上Pt，车体右，内直
    ''' </summary>
    ''' <returns></returns>
    Private Function upst_CT_right(line As Line, Plien As Line, PCline As Line, YdQy As Double) As List(Of Line)
        ' Right side. When the reference line's start X lies left of both ends of Plien, this
        ' returns a connector from that start to Plien's end. When the start X lies between
        ' Plien's start and end X, GetNewL_Horizontal is called with the negated offset, and its
        ' point becomes both line's start and Plien's end; nothing is returned then. E.g. XdL 10
        ' with Plien X 20→30 gives a connector, and Plien X 5→30 gives the move.
        upst_CT_right = New List(Of Line)
        Dim XdL As Double
        Dim X_plei As Double
        Dim X_plpen As Double

        ' XdL is read before any endpoint is moved, so the PCline clamp below uses the original
        ' start X even if the shared point changes it.
        XdL = line.StartPoint.X
        X_plei = Plien.StartPoint.X
        X_plpen = Plien.EndPoint.X

        '先执行
        If XdL < X_plei And XdL < X_plpen Then
            Dim Pt1Pt2 As Line
            Pt1Pt2 = New Line(line.StartPoint, Plien.EndPoint)
            upst_CT_right.Add(Pt1Pt2)
        End If

        ' The between case needs Plien to run left to right (start X < XdL < end X). A reversed
        ' Plien, or an X exactly equal to an end, matches neither branch.
        If XdL < X_plpen And XdL > X_plei Then
            '新点的Y值=收到的各直线的各Y值
            Dim NewL_Horizontal As Point3d

            NewL_Horizontal = GetNewL_Horizontal(Plien, -YdQy, PTorEN.pt)

            ' Both assignments are made so line and Plien end on the same corner point.
            line.StartPoint = NewL_Horizontal
            Plien.EndPoint = NewL_Horizontal
        End If

        '组合二直线起点，终点
        If line.StartPoint.Y > line.EndPoint.Y Then
            If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                If PCline.StartPoint.X > XdL Then
                    PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                End If
            End If
        End If
        If line.StartPoint.Y < line.EndPoint.Y Then
            If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                If PCline.StartPoint.X > XdL Then
                    PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' 上En，车体右，内直
    ''' </summary>
    ''' <returns></returns>
    Private Function upen_CT_right(line As Line, Nlien As Line, PCline As Line, YdQy As Double) As List(Of Line)
        ' Mirror of upst_CT_right for line's end and the following line Nlien. The connector runs
        ' from line's end to Nlien's start and is added only when neither Nlien end equals the
        ' default Point3d, the origin.
        upen_CT_right = New List(Of Line)
        Dim XdL As Double
        Dim X_nlei As Double
        Dim X_nlpen As Double
        XdL = line.StartPoint.X
        X_nlei = Nlien.StartPoint.X
        X_nlpen = Nlien.EndPoint.X

        If XdL < X_nlei And XdL < X_nlpen Then
            Dim Pt2Pt0 As Line
            Pt2Pt0 = New Line(line.EndPoint, Nlien.StartPoint)
            If Nlien.StartPoint <> Nothing And Nlien.EndPoint <> Nothing Then
                upen_CT_right.Add(Pt2Pt0)
            End If
        End If

        ' Here the between case needs Nlien to run right to left (end X < XdL < start X). The
        ' shared point replaces line's end and Nlien's start.
        If XdL < X_nlei And XdL > X_nlpen Then
            Dim NewL_Horizontal As Point3d
            NewL_Horizontal = GetNewL_Horizontal(Nlien, -YdQy, PTorEN.en)
            line.EndPoint = NewL_Horizontal
            Nlien.StartPoint = NewL_Horizontal
        End If

        ' Same clamp as upst_CT_right, still keyed on the start X read before the move.
        If line.StartPoint.Y > line.EndPoint.Y Then
            If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                If PCline.StartPoint.X > XdL Then
                    PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                End If
            End If
        End If
        If line.StartPoint.Y < line.EndPoint.Y Then
            If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                If PCline.StartPoint.X > XdL Then
                    PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' 上Pt，折弯左,内直
    ''' </summary>
    ''' <returns></returns>
    Private Function upst_CT_left(line As Line, Plien As Line, PCline As Line, YdQy As Double) As List(Of Line)
        ' Left-hand mirror of upst_CT_right. The connector is made when XdL lies right of both
        ' Plien ends. The shared point is requested with YdQy not negated, and only when Plien's
        ' end X < XdL < start X.
        upst_CT_left = New List(Of Line)
        Dim XdL As Double
        Dim X_plei As Double
        Dim X_plpen As Double

        XdL = line.StartPoint.X
        X_plei = Plien.StartPoint.X
        X_plpen = Plien.EndPoint.X

        If XdL > X_plei And XdL > X_plpen Then
            Dim Pt1Pt2 As Line
            Pt1Pt2 = New Line(line.StartPoint, Plien.EndPoint)
            upst_CT_left.Add(Pt1Pt2)
        End If

        If XdL > X_plpen And XdL < X_plei Then
            '新点的Y值=收到的各直线的各Y值
            Dim NewL_Horizontal As Point3d

            NewL_Horizontal = GetNewL_Horizontal(Plien, YdQy, PTorEN.pt)
            line.StartPoint = NewL_Horizontal
            Plien.EndPoint = NewL_Horizontal
        End If

        ' PCline's direction decides which end is clamped: whichever end has the smaller X is
        ' pushed right to XdL if it lies left of it. The Y test always uses PCline's start. E.g.
        ' PCline (20,50)→(4,50) with XdL 10 becomes (20,50)→(10,50). A vertical PCline with equal
        ' X at both ends matches neither block.
        If PCline.StartPoint.X > PCline.EndPoint.X Then
            If line.StartPoint.Y > line.EndPoint.Y Then
                If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                    If PCline.EndPoint.X < XdL Then
                        PCline.EndPoint = New Point3d(XdL, PCline.EndPoint.Y, 0)
                    End If
                End If
            End If
            If line.StartPoint.Y < line.EndPoint.Y Then
                If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                    If PCline.EndPoint.X < XdL Then
                        PCline.EndPoint = New Point3d(XdL, PCline.EndPoint.Y, 0)
                    End If
                End If
            End If
        End If
        If PCline.StartPoint.X < PCline.EndPoint.X Then
            If line.StartPoint.Y > line.EndPoint.Y Then
                If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                    If PCline.StartPoint.X < XdL Then
                        PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                    End If
                End If
            End If
            If line.StartPoint.Y < line.EndPoint.Y Then
                If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                    If PCline.StartPoint.X < XdL Then
                        PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' 上En，折弯左,内直
    ''' </summary>
    ''' <returns></returns>
    Private Function upen_CT_left(line As Line, Nlien As Line, PCline As Line, YdQy As Double) As List(Of Line)
        ' Left-hand mirror of upen_CT_right. The connector is added when XdL lies right of both
        ' Nlien ends and neither end is the origin. The shared point is used when Nlien's start X
        ' < XdL < end X.
        upen_CT_left = New List(Of Line)
        Dim XdL As Double
        Dim X_nlei As Double
        Dim X_nlpen As Double
        XdL = line.StartPoint.X
        X_nlei = Nlien.StartPoint.X
        X_nlpen = Nlien.EndPoint.X

        If Nlien.StartPoint <> Nothing AndAlso (XdL > X_nlei And XdL > X_nlpen) Then
            Dim Pt2Pt0 As Line
            Pt2Pt0 = New Line(line.EndPoint, Nlien.StartPoint)
            If Nlien.StartPoint <> Nothing And Nlien.EndPoint <> Nothing Then upen_CT_left.Add(Pt2Pt0)
        End If

        If XdL > X_nlei And XdL < X_nlpen Then
            Dim NewL_Horizontal As Point3d
            NewL_Horizontal = GetNewL_Horizontal(Nlien, YdQy, PTorEN.en)
            line.EndPoint = NewL_Horizontal
            Nlien.StartPoint = NewL_Horizontal
        End If

        ' Same direction-dependent clamp as upst_CT_left, keyed on the start X read before any
        ' move.
        If PCline.StartPoint.X > PCline.EndPoint.X Then
            If line.StartPoint.Y > line.EndPoint.Y Then
                If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                    If PCline.EndPoint.X < XdL Then
                        PCline.EndPoint = New Point3d(XdL, PCline.EndPoint.Y, 0)
                    End If
                End If
            End If
            If line.StartPoint.Y < line.EndPoint.Y Then
                If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                    If PCline.EndPoint.X < XdL Then
                        PCline.EndPoint = New Point3d(XdL, PCline.EndPoint.Y, 0)
                    End If
                End If
            End If
        End If
        If PCline.StartPoint.X < PCline.EndPoint.X Then
            If line.StartPoint.Y > line.EndPoint.Y Then
                If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                    If PCline.StartPoint.X < XdL Then
                        PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                    End If
                End If
            End If
            If line.StartPoint.Y < line.EndPoint.Y Then
                If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                    If PCline.StartPoint.X < XdL Then
                        PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                    End If
                End If
            End If
        End If

    End Function

    ''上pt,CPT向右翻折
    ''' <summary>
    '''上pt,CPT向右翻折
    ''' </summary>
    ''' <param name="line">z在Pt2,线pt2ptz，线pt2ptk</param>
    ''' <returns></returns>
    Private Function upst_CPT_right(line As Line, Plien As Line, PCline As Line, YdQy As Double) As List(Of Line)
        ' Always returns the connector from line's start to Plien's end; neither line nor Plien is
        ' moved. PCline's start is pulled right to XdL, or, when PCline lies wholly right of XdL
        ' (the other side), its end with the smaller X is pulled left to XdL.
        upst_CPT_right = New List(Of Line)
        Dim XdL As Double

        XdL = line.StartPoint.X
        Dim Pt1Pt2 As Line
        ' Unlike the CT variants, no X test guards this connector, so it is added for any
        ' geometry.
        Pt1Pt2 = New Line(line.StartPoint, Plien.EndPoint)
        upst_CPT_right.Add(Pt1Pt2)

        '组合二直线起点，终点
        If line.StartPoint.Y > line.EndPoint.Y Then
            If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                If PCline.StartPoint.X < XdL Then
                    PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                End If
                ' This runs after the clamp above, and a start just moved to XdL fails this test,
                ' so at most one end of PCline moves per call.
                If PCline.StartPoint.X > XdL And PCline.EndPoint.X > XdL Then
                    If PCline.StartPoint.X < PCline.EndPoint.X Then PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0) Else PCline.EndPoint = New Point3d(XdL, PCline.EndPoint.Y, 0)
                End If
            End If
        End If
        If line.StartPoint.Y < line.EndPoint.Y Then
            If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                If PCline.StartPoint.X < XdL Then
                    PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0)
                End If
                If PCline.StartPoint.X > XdL And PCline.EndPoint.X > XdL Then
                    If PCline.StartPoint.X < PCline.EndPoint.X Then PCline.StartPoint = New Point3d(XdL, PCline.StartPoint.Y, 0) Else PCline.EndPoint = New Point3d(XdL, PCline.EndPoint.Y, 0)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' 折弯向右翻折，下En，CPT直
    ''' </summary>
    ''' <returns></returns>
    Private Function upen_CPT_right(line As Line, Nlien As Line, PCline As Line, YdQy As Double) As List(Of Line)
        ' Always adds a connector from line's end to Nlien's start unless an Nlien end equals the
        ' default Point3d. Neither line nor Nlien is moved.
        upen_CPT_right = New List(Of Line)
        Dim X_line As Double
        '直线信息

        X_line = line.StartPoint.X
        If Nlien.StartPoint <> Nothing And Nlien.EndPoint <> Nothing Then
            Dim Pt2Pt0 As Line
            Pt2Pt0 = New Line(line.EndPoint, Nlien.StartPoint)
            upen_CPT_right.Add(Pt2Pt0)
        End If

        If line.StartPoint.Y > line.EndPoint.Y Then
            ' A PCline lying at or left of X_line has its start pulled right to X_line. One lying
            ' at or right of it has its end, not its start, pulled left to X_line. Either happens
            ' only when PCline's start Y is within line's Y span. E.g. X_line 10 turns PCline
            ' (15,50)→(30,50) into (15,50)→(10,50).
            If PCline.StartPoint.X <= X_line And PCline.EndPoint.X < X_line Then
                If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                    If PCline.StartPoint.X < X_line Then
                        PCline.StartPoint = New Point3d(X_line, PCline.StartPoint.Y, 0)
                    End If
                End If
            End If
            ' This is tested after the block above, and a start just set to X_line is not greater
            ' than X_line, so both blocks cannot fire in one call.
            If PCline.StartPoint.X > X_line And PCline.EndPoint.X >= X_line Then
                If PCline.StartPoint.Y <= line.StartPoint.Y And PCline.StartPoint.Y >= line.EndPoint.Y Then
                    If PCline.StartPoint.X > X_line Then
                        PCline.EndPoint = New Point3d(X_line, PCline.EndPoint.Y, 0)
                    End If
                End If
            End If
        End If
        If line.StartPoint.Y < line.EndPoint.Y Then
            If PCline.StartPoint.X <= X_line And PCline.EndPoint.X < X_line Then
                If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                    If PCline.StartPoint.X < X_line Then
                        PCline.StartPoint = New Point3d(X_line, PCline.StartPoint.Y, 0)
                    End If
                End If
            End If
            If PCline.StartPoint.X > X_line And PCline.EndPoint.X >= X_line Then
                If PCline.StartPoint.Y >= line.StartPoint.Y And PCline.StartPoint.Y <= line.EndPoint.Y Then
                    If PCline.StartPoint.X > X_line Then
                        PCline.EndPoint = New Point3d(X_line, PCline.EndPoint.Y, 0)
                    End If
                End If
            End If
        End If
    End Function

    Private Function inherit(Entity1 As Autodesk.AutoCAD.DatabaseServices.Entity, ByRef Entity2 As Autodesk.AutoCAD.DatabaseServices.Entity)
        ' Entity2 must already exist, since only its properties are set. Its linetype is replaced
        ' only when Entity1's linetype is non-empty; otherwise Entity2 keeps its own.
        Entity2.Layer = Entity1.Layer
        Entity2.ColorIndex = Entity1.ColorIndex
        If Entity1.Linetype <> "" Then
            Entity2.Linetype = Entity1.Linetype
        End If
    End Function

    ''' <summary>
    ''' The return value is assigned only on the mismatch path, so a successful call returns
    ''' Nothing, and a non-empty string carries the message to show.
    ''' </summary>
    Private Function GETTh(outside_point As Point3d, back_point As Point3d) As String
        ' The two points must differ by the same amount in X and in Y, within 1e-6. E.g. (0,0) and
        ' (2,2) give Thickness 2. (0,0) and (2,3) return the mismatch message and leave Thickness
        ' and RMThickness unchanged.
        If Abs(Abs(outside_point.X - back_point.X) - Abs(outside_point.Y - back_point.Y)) < 0.000001 Then
            Thickness = Abs(outside_point.X - back_point.X)
        Else
            GETTh = "双截面各自的板厚不一致，请统一板厚" & vbCrLf
            Exit Function
        End If

        ' RMThickness starts as SM.paoyu and is overwritten by the rules below. When both KorTH_K
        ' and KorTH_TH are set, the TH rule wins because it runs last. E.g. Thickness 2 with
        ' value_K 0.4 gives 2 − 0.8 = 1.2.
        RMThickness = SM.paoyu
        If SM.NOpc Then
            ' Taking the NOpc path also sets SM.M201 and clears SM.M304 as a side effect of this
            ' call.
            SM.M201 = True
            SM.M304 = False
            If SM.KorTH_K Then
                RMThickness = Thickness - Thickness * SM.value_K
            End If
            If SM.KorTH_TH Then
                RMThickness = Thickness * SM.NOpc_TH
            End If
        End If
        ' Half applies only when NOpc is off and gives Thickness/2, so 2 becomes 1. With neither
        ' flag set, RMThickness stays SM.paoyu.
        If SM.Half And SM.NOpc = False Then
            RMThickness = Thickness / 2
        End If
    End Function

End Class
