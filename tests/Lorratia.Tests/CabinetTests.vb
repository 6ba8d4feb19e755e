Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports lorratia
Imports lorratia.SoftKey

''' <summary>
''' bk behind its two key checks: the methods it calls after them, with the values it hands them for a
''' 600 x 800 cabinet (walls 20 thick) holding one horizontal board from x 20 to 580 at y 400 to 418.
''' </summary>
Public Class CabinetTests
    Implements IDisposable
    ''' <summary>The files found before a test wrote its own (Nothing: there was none), put back after it.</summary>
    Private Shared ReadOnly Found As New Dictionary(Of String, Byte())

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each kv In Found
            If kv.Value Is Nothing Then File.Delete(kv.Key) Else File.WriteAllBytes(kv.Key, kv.Value)
        Next
        Found.Clear()
    End Sub

    ''' <summary>Stores text as SQ* and Buckle1 do: encrypted by HDkey, written as hex of its UTF-8 bytes.</summary>
    Private Shared Sub Save(rel As String, text As String)
        File.WriteAllText(Kept(rel), String.Concat(Encoding.UTF8.GetBytes(HDkey.EncryptString(text)).Select(Function(b) b.ToString("X2"))))
    End Sub

    ''' <summary>The file at rel, kept to be put back, in its folder (the add-in's folders exist beside it).</summary>
    Private Shared Function Kept(rel As String) As String
        Dim f = Path.Combine(Dir, rel)
        Directory.CreateDirectory(Path.GetDirectoryName(f))
        If Not Found.ContainsKey(f) Then Found(f) = If(File.Exists(f), File.ReadAllBytes(f), Nothing)
        Return f
    End Function

    ''' <summary>
    ''' The sections and the buckle made as a user makes them: each section two open outlines of a sheet 1 thick,
    ''' stored by its SQ command past the key check, the buckle by Buckle1's store past its check. SQA and SQD
    ''' keep the outline reaching lowest in Y, turned so that the other lies on its left, and Share_Buckle1 cuts
    ''' left-wall slots on rising segments, right-wall ones on falling: they agree when the side sections open
    ''' outwards (the left one to -X). SQW, SQS and Share_Buckle1 agree likewise when top and bottom open outwards.
    ''' </summary>
    Private Shared Sub Drawn()
        For Each rel In {"left/Public/left.HDs", "right/Public/right.HDs", "upper/Public/upper.HDs", "lower/Public/lower.HDs", "transverse/Public/transverse.HDs", "Vertical/Public/Vertical.HDs"}
            Kept(rel)
        Next
        Dim db = NewDrawing()
        Host.Feed(Add(db, Poly(False, 0, 0, 20, 0, 20, 300, 0, 300), Poly(False, 0, 1, 19, 1, 19, 299, 0, 299)),
                  Add(db, Poly(False, 20, 0, 0, 0, 0, 300, 20, 300), Poly(False, 20, 1, 1, 1, 1, 299, 20, 299)),
                  Add(db, Poly(False, 0, 20, 0, 0, 300, 0, 300, 20), Poly(False, 1, 20, 1, 1, 299, 1, 299, 20)),
                  Add(db, Poly(False, 0, 0, 0, 20, 300, 20, 300, 0), Poly(False, 1, 0, 1, 19, 299, 19, 299, 0)),
                  Add(db, Poly(False, 0, 18, 300, 18, 300, 0, 0, 0), Poly(False, 1, 17, 299, 17, 299, 1, 1, 1)),
                  Add(db, Poly(False, 18, 0, 18, 300, 0, 300, 0, 0), Poly(False, 17, 1, 17, 299, 1, 299, 1, 1)))
        Dim sq As New CalbeTor.Save()
        sq.leftGetPolylinePoints() : sq.rightGetPolylinePoints() : sq.upperProfile() : sq.lowerGetPolylinePoints()
        sq.transverseProfile() : sq.VerticalProfile()
        Dim slot = {New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 3), New Point2d(0, 3)}.Select(Function(p) Tuple.Create(p, 0.0)).ToList()
        Call New CalbeTor.Buckle1().WritePolylinesData({slot}.ToList(), Kept("Buckle/Buckle1/Buckle1.HDs"))
    End Sub

    Private Shared Sub Section(rel As String, ParamArray xy As Double())
        Dim sb As New StringBuilder()
        For i = 0 To xy.Length - 1 Step 2
            sb.AppendLine($"X: {xy(i)}, Y: {xy(i + 1)}, Z: 0")
        Next
        Save(rel, sb.ToString())
    End Sub

    ''' <summary>The profiles and buckle written by hand, for the rules.</summary>
    Private Shared Sub HandWritten()
        Section("left/Public/left.HDs", 20, 0, 0, 0, 0, 300, 20, 300)
        Section("right/Public/right.HDs", 0, 300, 20, 300, 20, 0, 0, 0)
        Section("upper/Public/upper.HDs", 300, 0, 300, 20, 0, 20, 0, 0)
        Section("lower/Public/lower.HDs", 0, 20, 0, 0, 300, 0, 300, 20)
        Section("transverse/Public/transverse.HDs", 0, 18, 300, 18, 300, 0, 0, 0)
        Section("Vertical/Public/Vertical.HDs", 18, 0, 18, 300, 0, 300, 0, 0)
        Save("Buckle/Buckle1/Buckle1.HDs", String.Join(Environment.NewLine, "Polyline Start", "0,0,0", "10,0,0", "10,3,0", "0,3,0", "Polyline End"))
    End Sub

    ''' <summary>The profiles and buckle (written by hand unless drawn), and the cabinet as callacColor and bk leave it before the walls.</summary>
    Private Shared Function Prepared(db As Database, Optional drawn As Boolean = False) As Cabinet
        If Not drawn Then HandWritten()
        Dim c As New Cabinet With {
            .acColor_JG = 7, .acColor_KKK = 1, .acColor_PC = 3, .acColor_PC_fan = 4, .acColor_BZX = 2, .acColor_BQ = 6,
            .layerName1 = "图层1", .layerName2 = "图层2", .layerName3 = "图层3", .layerName4 = "图层4",
            .Material201 = True, .Thickness = 1, .BaseOffset = 0.3, .valueRCha = 0.1, .HDPClENGTH = 1,
            .F3checkbox7 = True, .F3checkbox8 = True, .F3checkbox9 = True, .F3checkbox11 = True,
            .Buckle1B = 14, .Buckle1J = 50, .Buckle1_Width_reserve = 2, .Buckle1_kle_reserve = 0.5, .Buckle1_kong = 2,
            .Buckle1J_direction = "False", .Buckle2J_direction = "False", .KaWei1 = 2, .Buckle1WH = 10,
            .hole_D = 3, .hole_spacing = 80, .hole_spacing_B = 8,
            .valueL = 20, .valueR = 20, .valueU = 20, .valueD = 20, .width1 = 600, .height1 = 800,
            .sideL = 20, .sideR = 580, .sideU = 780, .sideD = 20, .leftstartPoint = New Point3d(0, 400, 0),
            .GetArea = True, .ShowMaterial = True, .TextH = "20"}
        c.Buckle1_Width = New GetBK().GETBuckle(Path.Combine(Dir, "Buckle\Buckle1\Buckle1.HDs")) + c.Buckle1_Width_reserve
        c.FilePath = Path.Combine(Dir, "Buckle\Buckle1\Buckle1.HDs")
        c.Buckle1Data = c.GETBuckle()
        Using tr = db.TransactionManager.StartTransaction()
            c.CallBZ(tr)
            tr.Commit()
        End Using
        c.Share_Buckle1()
        c.left_kakoukong_up.Add(398) : c.left_kakoukong_lower.Add(380)
        c.right_kakoukong_up.Add(398) : c.right_kakoukong_lower.Add(380)
        Return c
    End Function

    ''' <summary>The board as bk hands it to transverse(): 560 long, touching both side walls.</summary>
    Private Shared Sub Board(c As Cabinet)
        c.transversestartPoint = New Point3d(c.maxBOX1 + 1000, c.leftstartPoint.Y - c.height1 + 560, 0)
        c.width = 560 : c.height = 18 : c.Lsaid = 1 : c.Rsaid = 1
        c.transverse()
    End Sub

    ''' <summary>
    ''' The cabinet of the joint tests, drawn with its buckles: board T1 across the whole width at y 400 to
    ''' 418, board V standing on it from x 290 to 308 up to the top wall, board T2 from the left wall to
    ''' V's left face at y 600 to 618, and board V1 hanging under T1 from x 120 to 138, with the values bk
    ''' computes for them. Each board section has a round wire hole 6 across; V's section is 280 deep, so it
    ''' sits 10 in from the walls' (Page3 T centred). A board's first section segment is its top (T) or
    ''' right (V) skin; the other skin unfolds back along the depth. V's right skin starts flange deep. With
    ''' buckle2, buckle 2 (the same buckle, KaWei2 5) joins them too.
    ''' </summary>
    Private Shared Function Cabinet(db As Database, Optional rm As Boolean = False, Optional flange As Double = 0, Optional buckle2 As Boolean = False) As Cabinet
        Dim c = Prepared(db)
        c.F5Checkbox3 = rm
        c.LOWER_Buckle1Data = c.Buckle1Data.Select(Function(l) l.Select(Function(v) Tuple.Create(New Point2d(v.Item1.X, -v.Item1.Y), v.Item2)).ToList()).ToList()
        Save("transverse/Public/transverse.HDs", String.Join(Environment.NewLine, "X: 0, Y: 18, Z: 0", "X: 300, Y: 18, Z: 0", "X: 300, Y: 0, Z: 0", "X: 0, Y: 0, Z: 0", "shape: 0, x: 150, y: 6, w: 6, h: 6"))
        Save("Vertical/Public/Vertical.HDs", String.Join(Environment.NewLine, $"X: 18, Y: {flange}, Z: 0", "X: 18, Y: 280, Z: 0", "X: 0, Y: 280, Z: 0", "X: 0, Y: 0, Z: 0", "shape: 0, x: 100, y: 6, w: 6, h: 6"))
        c.Share_Buckle1()
        If buckle2 Then
            c.Buckle2B = 30 : c.Buckle2J = 80 : c.Buckle2WH = 10 : c.Buckle2_Width = 12 : c.Buckle2_Width_reserve = 2
            c.Buckle2_kle_reserve = 0.5 : c.Buckle2_kong = 2 : c.KaWei2 = 5
            c.Share_Buckle2()
        End If
        c.left_kakoukong_up.Insert(0, 598) : c.left_kakoukong_lower.Insert(0, 580)
        c.up_kakoukong_left.Add(270) : c.up_kakoukong_right.Add(288)
        If rm Then
            c.leftWaiKuang_A() : c.rightWaiKuang_A() : c.lowerWaiKuang_A() : c.upperWaiKuang_A()
        Else
            c.leftWaiKuang() : c.rightWaiKuang() : c.lowerWaiKuang() : c.upperWaiKuang()
        End If
        c.transversestartPoint = New Point3d(c.maxBOX1 + 1000, 0, 0)
        c.width = 560 : c.height = 18 : c.Lsaid = 1 : c.Rsaid = 1
        c.T_kakoukong_UP_UP.Add(270) : c.T_kakoukong_UP_LOWER.Add(288)
        c.T_kakoukong_LOWER_UP.Add(100) : c.T_kakoukong_LOWER_LOWER.Add(118)
        c.transverse()
        c.T_kakoukong_UP_UP.Clear() : c.T_kakoukong_UP_LOWER.Clear()
        c.T_kakoukong_LOWER_UP.Clear() : c.T_kakoukong_LOWER_LOWER.Clear()
        c.width = 270 : c.Rsaid = 0 : c.Tsaid_xia = 1
        c.transverse()
        c.VerticalstartPoint = New Point3d(c.transversestartPoint.X, 0, 0)
        c.width = 18 : c.height = 362 : c.Usaid = 1 : c.Vsaid_xia = 1
        c.V_kakoukong_left_UP.Add(162) : c.V_kakoukong_left_LOWER.Add(180)
        c.Vertical()
        c.height = 380 : c.Usaid = 0 : c.Vsaid_xia = 0 : c.Vsaid_shang = 1
        c.V_kakoukong_left_UP.Clear() : c.V_kakoukong_left_LOWER.Clear()
        c.Vertical()
        c.box()
        Return c
    End Function

    ''' <summary>
    ''' Where T1, T2, V and V1 start: after the top wall, each board 618 (V 578) unfolded less 0.3 on both sides
    ''' of its two bends, 1000 apart.
    ''' </summary>
    Private Shared Function Starts(c As Cabinet) As Double()
        Return {c.BackboardPoint.X, c.BackboardPoint.X + 1616.8, c.BackboardPoint.X + 2 * 1616.8, c.BackboardPoint.X + 2 * 1616.8 + 1576.8}
    End Function

    ''' <summary>The closed outlines in the hole colour (slots) whose lower edge is at y, by their left X.</summary>
    Private Shared Function Row(db As Database, x0 As Double, x1 As Double, y As Double) As List(Of Double)
        Return All(Of Polyline)(db).Where(Function(p) p.ColorIndex = 1 AndAlso Inside(p, x0, x1) AndAlso Math.Abs(p.GeometricExtents.MinPoint.Y - y) < 0.001).Select(Function(p) Math.Round(p.GeometricExtents.MinPoint.X - x0, 6)).OrderBy(Function(x) x).ToList()
    End Function

    Private Shared Function Inside(e As Entity, x0 As Double, x1 As Double) As Boolean
        Return e.GeometricExtents.MinPoint.X >= x0 - 0.001 AndAlso e.GeometricExtents.MaxPoint.X <= x1 + 0.001
    End Function

    <Fact>
    Public Sub Bk_draws_the_walls_the_back_and_a_board_as_flat_panels_with_the_summary_note()
        Drawn()
        Dim db = NewDrawing()
        Dim c = Prepared(db, True)
        c.Buckle2B = 30 : c.Buckle2J = 80 : c.Buckle2WH = 10 : c.Buckle2_Width = 12 : c.Buckle2_Width_reserve = 2
        c.Buckle2_kle_reserve = 0.5 : c.Buckle2_kong = 2 : c.KaWei2 = 5
        c.Share_Buckle2()
        c.leftWaiKuang()
        c.rightWaiKuang()
        c.lowerWaiKuang()
        c.upperWaiKuang()
        c.Backboard()
        Board(c)
        c.box()
        c.GetText()

        Dim polys = All(Of Polyline)(db)
        Dim outlines = polys.Where(Function(p) p.Layer = "图层1" AndAlso p.ColorIndex = 7 AndAlso p.Closed).ToList()
        ' Two side walls as high as the cabinet, top and bottom as wide, the back inside the walls, the board.
        Assert.Equal(2, outlines.Where(Function(p) Math.Abs(p.GeometricExtents.MaxPoint.Y - p.GeometricExtents.MinPoint.Y - 800) < 0.001).Count)
        Assert.Equal(2, outlines.Where(Function(p) Math.Abs(p.GeometricExtents.MaxPoint.Y - p.GeometricExtents.MinPoint.Y - 600) < 0.001).Count)
        Assert.Single(outlines.Where(Function(p) Math.Abs(p.Area - 560 * 760) < 0.001))
        Assert.Single(outlines.Where(Function(p) Math.Abs(p.GeometricExtents.MaxPoint.Y - p.GeometricExtents.MinPoint.Y - 560) < 0.001))
        ' Left section 20 + 300 + 20 as stored, with two outside bends, each shortening both sides by 0.3.
        Dim left = outlines.First(Function(p) p.GeometricExtents.MinPoint.X = 0)
        Assert.Equal(338.8, left.GeometricExtents.MaxPoint.X, 6)
        Dim grooves = All(Of Line)(db).Where(Function(l) Inside(l, 0, 338.8)).ToList()
        Assert.Equal({19.7, 319.1}, grooves.Select(Function(l) Math.Round(l.StartPoint.X, 6)).OrderBy(Function(x) x))
        Assert.All(grooves, Sub(l) Assert.Equal("图层2", l.Layer))
        ' Where the board meets the left wall, at its height: five slots of buckle 1 and three of buckle 2.
        Dim slots = polys.Where(Function(p) p.ColorIndex = 1 AndAlso Inside(p, 0, 338.8)).ToList()
        Assert.Equal(5, slots.Where(Function(s) Math.Abs(s.GeometricExtents.MinPoint.Y - (400 - 800 + 20 + 380 + 2)) < 0.001).Count)
        Assert.Equal(3, slots.Where(Function(s) Math.Abs(s.GeometricExtents.MinPoint.Y - (400 - 800 + 20 + 380 + 5)) < 0.001).Count)
        ' And at each end of it the corner slots of both buckles, for the top and bottom walls.
        Assert.Equal(24, slots.Count)
        Dim note = All(Of MText)(db).Single(Function(t) t.Text.Contains("展开面积"))
        Assert.Contains("材质: 201#", note.Text)
        Assert.Contains("总刨槽长度: ", note.Text)
        Assert.True(note.Location.X > c.textstart_X)
    End Sub

    <Fact>
    Public Sub Slots_of_the_left_wall_and_of_the_board_end_sit_at_the_same_depth()
        Dim db = NewDrawing()
        Dim c = Prepared(db)
        c.leftWaiKuang()
        Dim boardX = c.maxBOX1 + 1000
        Board(c)
        Dim wall = Row(db, 20.7, 400, 400 - 800 + 20 + 380 + 2)
        Dim top = All(Of Polyline)(db).Where(Function(p) p.ColorIndex = 1 AndAlso p.GeometricExtents.MinPoint.X >= boardX AndAlso p.GeometricExtents.MaxPoint.Y > c.leftstartPoint.Y - 800 + 560 - 10).Select(Function(p) Math.Round(p.GeometricExtents.MinPoint.X - boardX, 6)).OrderBy(Function(x) x).ToList()
        Assert.Equal(5, wall.Count)
        Assert.Equal(wall, top)
    End Sub

    <Fact>
    Public Sub Every_joint_has_slots_on_both_parts_and_the_lower_buckle_holds_the_bottom_ends()
        Dim db = NewDrawing()
        Dim c = Cabinet(db)
        Dim T1 = Starts(c)(0), T2 = Starts(c)(1), V = Starts(c)(2), V1 = Starts(c)(3)
        Dim left = Row(db, 0, 338.8, 396)
        Assert.Equal(5, left.Count)
        ' The left wall's top and bottom ends, T1 and T2 at its height, KaWei in from each.
        For Each y In {400 - 800 + 2, 400 - 800 + 20 + 380 + 2, 400 - 800 + 20 + 580 + 2}
            Assert.Equal(left, Row(db, 0, 338.8, y))
        Next
        ' The bottom wall's two ends, its bottom the cabinet's left: its section unfolds as the left one.
        Assert.Equal(left, Row(db, c.lowerstartPoint.X, c.upperstartPoint.X, 400 - 600 + 2))
        Assert.Equal(left, Row(db, c.lowerstartPoint.X, c.upperstartPoint.X, 400 - 4))
        ' The top wall's ends and V on it (its web unfolds the other way round).
        For Each y In {400 - 600 + 2, 400 - 600 + 20 + 270 + 2, 400 - 4}
            Assert.Equal(5, Row(db, c.upperstartPoint.X, c.BackboardPoint.X, y).Count)
        Next
        ' T2's end against V and V's cross slots for it, in V's left skin (296.8 on, running back: 12 wide at
        ' depth d from 564.8 - d); V's bottom end on T1 and T1's cross slots for it, in T1's top skin.
        Dim t2End = Row(db, T2, T2 + 300, -270 + 2)
        Assert.Equal(5, t2End.Count)
        Assert.Equal(t2End, Row(db, V, V + 580, -180 + 2).Select(Function(x) Math.Round(564.8 - x + 10, 6)).Reverse())
        Assert.Equal(Row(db, T1, T1 + 620, -288 + 2), Row(db, V, V + 580, -362 + 2).Select(Function(x) x + 10))
        ' V1's top end against T1 and T1's cross slots for it, in T1's bottom skin (316.8 on).
        Dim v1End = Row(db, V1, V1 + 580, -4)
        Assert.Equal(5, v1End.Count)
        Assert.Equal(v1End.Select(Function(x) Math.Round(604.8 - x - 10, 6)).Reverse(), Row(db, T1, T1 + 620, -118 + 2))
        ' Bottom wall (2 rows), bottom corners of the side walls, V's bottom end and T1 under it: 6 rows of 5.
        Dim notes = All(Of MText)(db).Select(Function(t) t.Text).ToList()
        Assert.Equal({"数量: 80", "数量: 30"}, notes)
    End Sub

    <Fact>
    Public Sub A_vertical_board_with_a_shorter_right_skin_takes_slots_only_where_both_skins_are_at_both_ends()
        Dim db = NewDrawing()
        Dim c = Cabinet(db, flange:=100)
        Dim T1 = Starts(c)(0), V = Starts(c)(2)
        Dim top = Row(db, V, V + 580, -4)
        Assert.Equal(3, top.Count)
        Assert.Equal(top, Row(db, V, V + 580, -362 + 2))
        ' T1's cross slots for V's bottom end, 100 further along the depth than with a full skin.
        Assert.Equal(top.Select(Function(x) x + 110), Row(db, T1, T1 + 620, -288 + 2))
        ' Buckle 2 likewise.
        db = NewDrawing()
        c = Cabinet(db, flange:=100, buckle2:=True)
        V = Starts(c)(2)
        top = Row(db, V, V + 580, -7)
        Assert.NotEmpty(top)
        Assert.Equal(top, Row(db, V, V + 580, -362 + 5))
    End Sub

    <Fact>
    Public Sub Boards_get_the_wire_holes_of_the_boards_meeting_them()
        Dim db = NewDrawing()
        Dim c = Cabinet(db)
        Dim T1 = Starts(c)(0), V = Starts(c)(2)
        Dim holes = All(Of Circle)(db).Where(Function(h) h.Radius = 3).Select(Function(h) h.Center).ToList()
        ' V's hole (x 100, y 6) in T1 at 100 + 10 along the depth, 6 right of V's left face at 270.
        Assert.Contains(New Point3d(T1 + 113, -270 - 9, 0), holes)
        ' T2's hole (x 150, y 6) in V's left skin at 150 - 10, 6 above T2's bottom face 180 below V's top.
        Assert.Contains(holes, Function(h) h.DistanceTo(New Point3d(V + 576.8 - 146 + 3, -180 + 9, 0)) < 0.000001)
        ' V1's hole in T1's bottom skin (316.8 on, depth d at 616.8 - d) at 110, 6 right of V1's left face at 100.
        Assert.Contains(holes, Function(h) h.DistanceTo(New Point3d(T1 + 616.8 - 116 + 3, -100 - 9, 0)) < 0.000001)
        ' With the walls' (T1 and T2 in the left wall, T1 in the right, V in the top).
        Assert.Equal(7, holes.Count)
    End Sub

    <Fact>
    Public Sub With_RM_every_joint_takes_pin_holes_and_no_buckle_is_drawn()
        Dim db = NewDrawing()
        Dim c = Cabinet(db, rm:=True)
        Assert.Empty(All(Of Polyline)(db).Where(Function(p) p.ColorIndex = 1))
        Assert.Empty(All(Of MText)(db))
        Dim pins = All(Of Circle)(db).Where(Function(h) h.Radius = 1.5).ToList()
        Dim at = Function(x0 As Double, y As Double) pins.Where(Function(p) p.Center.X > x0 AndAlso p.Center.X < x0 + 620 AndAlso Math.Abs(p.Center.Y - y) < 0.001).Select(Function(p) Math.Round(p.Center.X - x0, 6)).OrderBy(Function(x) x).ToList()
        ' On the left wall: mid T1 and T2, and mid the top and bottom walls at its ends.
        For Each y In {400 - 800 + 20 + 389, 400 - 800 + 20 + 589, 400 - 10, 400 - 800 + 10}
            Assert.Equal(c.T_Hole.Count, at(0, y).Count)
        Next
        ' V's bottom end on T1 and T1 mid V; V1's top end and T1's bottom skin mid V1; T2's end against V and
        ' V's left skin mid T2: only where V, 280 deep, has them, so three of T2's five.
        Dim T1 = Starts(c)(0), T2 = Starts(c)(1), V = Starts(c)(2), V1 = Starts(c)(3)
        Assert.Equal(at(T1, -279), at(V, -362 + 3).Select(Function(x) x + 10))
        Assert.Equal(at(V1, -3).Select(Function(x) Math.Round(616.8 - x - 10, 6)).Reverse(), at(T1, -109))
        Dim t2End = at(T2, -270 + 3)
        Assert.Equal(3, t2End.Count)
        Assert.Equal(t2End, at(V, -171).Select(Function(x) Math.Round(576.8 - x + 10, 6)).Reverse())
    End Sub

    ''' <summary>
    ''' Buckle1's and Buckle2's stores, behind their key checks (each file by the write behind the check), from a
    ''' buckle drawn right to left with a line beside it: bk reads it from each folder as drawn, mirrored in X,
    ''' in Y and in both, each turned to start at its left end; the line is left out.
    ''' </summary>
    <Fact>
    Public Sub The_buckle_stores_give_bk_the_buckle_as_drawn_and_mirrored_in_X_in_Y_and_in_both()
        Dim expected As New Dictionary(Of String, Double()) From {
            {"Buckle{0}", {0, 0, 10, 0, 10, 5}}, {"Buckle{0}_Mirrored", {-10, 5, -10, 0, 0, 0}},
            {"LOWER_Buckle{0}", {0, 0, 10, 0, 10, -5}}, {"LOWER_Buckle{0}_Mirrored", {-10, -5, -10, 0, 0, 0}}}
        For Each n In {1, 2}
            For Each name In expected.Keys
                Kept($"Buckle/Buckle{n}/{String.Format(name, n)}.HDs")
            Next
        Next
        Dim picked = Add(NewDrawing(), Poly(False, 10, 5, 10, 0, 0, 0), New Line(New Point3d(0, 0, 0), New Point3d(5, 5, 0)))
        Host.Feed(picked, "", picked, "")
        Host.WatchMessageBoxes()
        Dim b1 As New CalbeTor.Buckle1(), b2 As New CalbeTor.Buckle2()
        b1.StoreBuckle()
        b2.StoreBuckle()
        For Each n In {1, 2}
            For Each kv In expected
                Dim c As New Cabinet With {.FilePath = Path.Combine(Dir, $"Buckle/Buckle{n}/{String.Format(kv.Key, n)}.HDs")}
                Assert.Equal(kv.Value, c.GETBuckle().Single().SelectMany(Function(v) {v.Item1.X, v.Item1.Y}))
            Next
        Next
    End Sub

    Private Shared Function Outlines(db As Database) As List(Of Polyline)
        Return All(Of Polyline)(db).Where(Function(p) p.Layer = "图层1" AndAlso p.ColorIndex = 7).ToList()
    End Function

    <Theory>
    <InlineData(1, 560, 760)>
    <InlineData(2, 600, 800)>
    <InlineData(3, 580, 780)>
    <InlineData(4, 570, 785)>
    Public Sub The_back_is_as_big_as_its_Backsize_option_says(backsize As Integer, w As Double, h As Double)
        Dim db = NewDrawing()
        Dim c = Prepared(db)
        c.F2checkbox4 = backsize = 1 : c.F2checkbox5 = backsize = 2 : c.F2checkbox8 = backsize = 3 : c.F2checkbox15 = backsize = 4
        ' 自动: the opening the walls' back flanges leave, as long as the edge-offset helpers measured them.
        c.leftboard = 10 : c.rightboard = 20 : c.upboard = 5 : c.lowerboard = 10
        c.Backboard()
        Dim back = Outlines(db).Single()
        Assert.Equal(w, back.GeometricExtents.MaxPoint.X - back.GeometricExtents.MinPoint.X, 6)
        Assert.Equal(h, back.GeometricExtents.MaxPoint.Y - back.GeometricExtents.MinPoint.Y, 6)
    End Sub

    <Fact>
    Public Sub The_back_options_draw_a_flat_sheet_a_sheet_with_four_flanges_or_one_sheet_with_the_side_walls()
        Dim db = NewDrawing()
        Dim c = Prepared(db)
        c.F2checkbox3 = True
        c.Backboard()
        Assert.Equal(4, Outlines(db).Single().NumberOfVertices)
        Assert.Empty(All(Of Line)(db))

        ' 四边扣背板: a flange of Back3size + 尺寸补正 on each side of the 560 x 760 face, bent along the face's edges.
        db = NewDrawing()
        c = Prepared(db)
        c.F2checkbox2 = True : c.F2textbox3 = 5 : c.F2textbox7 = 1
        c.Backboard()
        Dim back = Outlines(db).Single()
        Assert.Equal(12, back.NumberOfVertices)
        Assert.Equal(572, back.GeometricExtents.MaxPoint.X - back.GeometricExtents.MinPoint.X, 6)
        Assert.Equal(560 * 760 + 2 * 6 * (560 + 760), back.Area, 6)
        Dim bends = All(Of Line)(db)
        Assert.Equal(2 * 560 + 2 * 760, bends.Sum(Function(l) l.Length), 6)
        Assert.All(bends, Sub(l) Assert.Equal("图层2", l.Layer))

        ' 左右一体: the back 560 wide between the side walls' back ends, a concave bend (0.7 each side) at each.
        db = NewDrawing()
        c = Prepared(db)
        c.F2checkbox7 = True
        c.leftWaiKuang()
        c.rightWaiKuang()
        c.Backboard()
        Dim cuts = Outlines(db)
        Assert.DoesNotContain(cuts, Function(p) p.Closed)
        Dim left = cuts.Where(Function(p) p.GeometricExtents.MinPoint.X = 0).Max(Function(p) p.GeometricExtents.MaxPoint.X)
        Dim right = cuts.Where(Function(p) p.GeometricExtents.MaxPoint.X - p.GeometricExtents.MinPoint.X > 300).Max(Function(p) p.GeometricExtents.MinPoint.X)
        Assert.Equal(560 + 4 * 0.7, right - left, 6)
        ' One sheet: every end of a cut meets the end of another.
        Dim ends = cuts.SelectMany(Function(p) {p.StartPoint, p.EndPoint}).ToList()
        Assert.All(ends, Sub(e) Assert.Equal(2, ends.Where(Function(f) f.DistanceTo(e) < 0.001).Count()))
        Dim joints = All(Of Line)(db).Where(Function(l) l.StartPoint.X > left AndAlso l.StartPoint.X < right).ToList()
        Assert.Equal({Math.Round(left + 0.7, 6), Math.Round(right - 0.7, 6)}, joints.Select(Function(l) Math.Round(l.StartPoint.X, 6)).OrderBy(Function(x) x))
        Assert.All(joints, Sub(l) Assert.Equal(760, l.Length, 6))
        Assert.All(joints, Sub(l) Assert.Equal("图层3", l.Layer))
    End Sub

    <Fact>
    Public Sub Splice_cuts_the_side_walls_ends_at_45_degrees_or_stands_them_between_top_and_bottom()
        ' 角度拼接: the flanges (20 from the face) end 20 short of each end, the face runs the full 800.
        Dim db = NewDrawing()
        Dim c = Prepared(db)
        c.F2checkbox14 = True
        c.leftWaiKuang()
        Dim wall = Outlines(db).Single(Function(p) p.Closed)
        Dim tops = Enumerable.Range(0, wall.NumberOfVertices).Select(Function(i) wall.GetPoint2dAt(i)).Where(Function(v) v.Y > 0).Select(Function(v) v.Y)
        Assert.Equal({380.0, 400, 400, 380}, tops)
        Assert.All(All(Of Line)(db), Sub(l) Assert.Equal(800, l.Length, 6))

        ' 上下直通: the side wall 760 long, between the top and bottom walls; the board's slots still 380 above the
        ' inner bottom, now its end, and the corner slots at that end.
        db = NewDrawing()
        c = Prepared(db)
        c.F2checkbox13 = True
        c.leftWaiKuang()
        wall = Outlines(db).Single(Function(p) p.Closed)
        Dim bottom = wall.GeometricExtents.MinPoint.Y
        Assert.Equal(760, wall.GeometricExtents.MaxPoint.Y - bottom, 6)
        Dim slots = All(Of Polyline)(db).Where(Function(p) p.ColorIndex = 1).Select(Function(p) Math.Round(p.GeometricExtents.MinPoint.Y - bottom, 6)).ToList()
        Assert.Equal(5, slots.Where(Function(y) y = 380 + 2).Count())
        Assert.Contains(2.0, slots)
    End Sub

    <Fact>
    Public Sub A_board_panel_takes_its_number_the_dashed_grooves_and_the_lengthened_ends_with_cut_lines()
        Dim db = NewDrawing()
        Dim c = Prepared(db)
        c.GetLabel_Text = True : c.Label_Text = "A-" : c.Label_Value = 3 : c.Label_TextH = 5 : c.Label_Text_X = 10 : c.Label_Text_Y = 4 : c.Label_Color = 5
        c.Dash = True
        ' Both end segments (300) shorter than Value1: 加双头 lengthens both ends by Value2, 剪断线 in Color6.
        c.Getthening = 400 : c.lengthening = 10 : c.Twothening = True : c.JD_thening = True : c.acColor_JD = 6
        Board(c)
        Dim o = New Point3d(1000, c.leftstartPoint.Y - 800 + 560, 0)
        Dim cuts = All(Of Line)(db).Where(Function(l) l.ColorIndex = 6).ToList()
        Assert.Equal(2, cuts.Count)
        Assert.All(cuts, Sub(l) Assert.Equal(560 + 10, l.Length, 6))
        Dim x0 = cuts.Min(Function(l) l.StartPoint.X), x1 = cuts.Max(Function(l) l.StartPoint.X)
        Assert.Equal(o.X, x0, 6)
        Dim panel = Outlines(db).Single(Function(p) p.Closed)
        Assert.Equal(x0 - 10, panel.GeometricExtents.MinPoint.X, 6)
        Assert.Equal(x1 + 10, panel.GeometricExtents.MaxPoint.X, 6)
        Assert.All(All(Of Line)(db).Where(Function(l) l.ColorIndex <> 6), Sub(l) Assert.Equal("ACAD_ISO03W100", l.Linetype))
        Dim number = All(Of MText)(db).Single()
        Assert.Equal("A-3", number.Text)
        Assert.Equal(5, number.TextHeight)
        Assert.Equal(5, number.ColorIndex)
        Assert.True(number.Location.DistanceTo(New Point3d((x0 + x1) / 2 - 5 + 10, o.Y - 280 + 2.5 + 4, 0)) < 0.000001)
    End Sub

    ''' <summary>Where the decimal separator is a comma, bk still reads setting.xml's thicknesses, 1.0 and 0.5, and the buckle's fractions.</summary>
    <Fact>
    Public Sub Bk_reads_decimal_settings_and_the_buckle_the_same_where_the_decimal_separator_is_a_comma()
        Save("Buckle/Buckle1/Buckle1.HDs", String.Join(Environment.NewLine, "Polyline Start", "0,0,0", "10.5,0,0.25", "10.5,3,0", "Polyline End"))
        WithCommaDecimals(Sub()
                              Dim c As New Cabinet With {.FilePath = Path.Combine(Dir, "Buckle\Buckle1\Buckle1.HDs")}
                              c.callacColor()
                              Assert.Equal({1.0, 0.5}, {c.Thickness, c.BaseOffset})
                              Assert.Equal({0, 0, 0, 10.5, 0, 0.25, 10.5, 3, 0}, c.GETBuckle().Single().SelectMany(Function(v) {v.Item1.X, v.Item1.Y, v.Item2}))
                          End Sub)
    End Sub

    <Fact>
    Public Sub A_missing_buckle_file_is_reported_and_gives_no_profile()
        NewDrawing()
        Dim c As New Cabinet With {.FilePath = Path.Combine(Dir, "Buckle\Buckle9\Buckle9.HDs")}
        Assert.Contains("没有储存的卡扣数据.", Said(Sub() Assert.Empty(c.GETBuckle())))
    End Sub

    <Fact>
    Public Sub A_layer_CallBZ_cannot_add_is_reported_and_bk_s_transaction_keeps_its_work()
        Dim db = NewDrawing()
        Dim c As New Cabinet With {.layerName1 = "图层1", .layerName2 = "", .layerName3 = "图层3", .layerName4 = "图层4"}
        Dim printed = Said(Sub()
                               Using tr = db.TransactionManager.StartTransaction()
                                   c.CallBZ(tr)
                                   tr.Commit()
                               End Using
                           End Sub)
        Assert.Contains("ErrorBZ: ", printed)
        Using tr = db.TransactionManager.StartTransaction()
            Assert.True(CType(tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable).Has("CalbeTor"))
            Assert.True(CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable).Has("图层1"))
        End Using
    End Sub
End Class
