Imports System.Xml.Linq
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports velriria

''' <summary>SDC behind the key check (runScbt, or public_value then openW) with the settings' defaults: panel
''' depth 300, back thickness 5, slot width 12, end margin 10, 3 slots, back spacing 100, clearance 3.</summary>
Public Class SDCTests
    ''' <summary>The keys SDC reads, with the values 012's REHDSET writes.</summary>
    Private Shared ReadOnly Settings As XElement =
        <Setting>
            <Home><Module3 Fdepth="300" Bthickness="5" Hea="0" Tea="0" Nob="0"/></Home>
            <Page6>
                <Color Color1="255,255,255" Color7="50,205,50" Color8="127,255,0" Color9="127,255,0"/>
                <Layer Layer1="图层1"/>
            </Page6>
            <Page16 Value1="12" Value2="10" Value3="3" Value4="100" Value5="3" Value6="0.1" Value7="0.1" Value8="0.1"/>
        </Setting>

    ' A cabinet front 1000 x 600 with walls 20 thick, an upright from floor to top and a shelf from it to the right wall.
    Private ReadOnly Outer As Polyline = Poly(True, 0, 0, 1000, 0, 1000, 600, 0, 600)
    Private ReadOnly Inner As Polyline = Poly(True, 20, 20, 980, 20, 980, 580, 20, 580)
    Private ReadOnly Shelf As Polyline = Poly(True, 510, 280, 980, 280, 980, 300, 510, 300)
    Private ReadOnly Upright As Polyline = Poly(True, 490, 20, 510, 20, 510, 580, 490, 580)

    ''' <summary>Each dimension as "x,y length", in the order drawn.</summary>
    Private Shared Function Dims(db As Database) As String()
        Return All(Of RotatedDimension)(db).Select(Function(d) $"{d.XLine1Point.X},{d.XLine1Point.Y} {d.Measurement}").ToArray()
    End Function

    ''' <summary>The open slot outlines drawn along an edge at x (vertical edge) or y (horizontal edge).</summary>
    Private Shared Function Slots(db As Database, Optional x As Double = Double.NaN, Optional y As Double = Double.NaN) As List(Of Point3d)
        Return All(Of Polyline)(db).Where(Function(p) Not p.Closed AndAlso (p.GetPoint3dAt(0).X = x OrElse p.GetPoint3dAt(0).Y = y)).Select(Function(p) p.GetPoint3dAt(0)).ToList()
    End Function

    <Fact>
    Public Sub SDC_draws_side_panels_panels_3_and_4_the_back_panel_and_one_panel_per_piece()
        Dim db = NewDrawing("ALL", "2000,0")
        Add(db, Outer, Inner, Shelf, Upright)
        WithSettings(Settings, AddressOf New newSCBT().runScbt)
        ' Two side panels 300 x 600 (the outer height), panels 3 and 4 300 x 960 (the inner width), the back
        ' panel 1000 x 600, then the shelf's panel 300 x 470 and the upright's 300 x 560.
        Assert.Equal({"2000,600 300", "2000,0 600", "2600,600 300", "2600,0 600",
                      "3200,960 300", "3200,0 960", "3800,960 300", "3800,0 960",
                      "4400,600 1000", "4400,0 600", "6000,470 300", "6000,0 470", "6600,560 300", "6600,0 560"}, Dims(db))
        Dim drawn = All(Of Entity)(db).Where(Function(e) (TypeOf e Is Line OrElse TypeOf e Is Polyline) AndAlso e.GeometricExtents.MinPoint.X >= 2000).ToList()
        Assert.All(drawn, Sub(e) Assert.Equal("图层1", e.Layer))
        ' Mortises: the shelf's right end in side panel 2, the upright's head and foot in panels 3 and 4, the
        ' shelf's and the upright's back tabs (5 each) in the back panel, the shelf's left end in the upright's panel.
        Dim closed = drawn.OfType(Of Polyline)().Where(Function(p) p.Closed).Select(Function(p) p.GetPoint3dAt(0).X).ToList()
        Dim inPanel = Function(x0 As Double, x1 As Double) closed.Where(Function(x) x >= x0 AndAlso x <= x1).Count()
        Assert.Equal({0, 3, 3, 3, 10, 0, 3}, {inPanel(2000, 2300), inPanel(2600, 2900), inPanel(3200, 3500), inPanel(3800, 4100), inPanel(4400, 5400), inPanel(6000, 6300), inPanel(6600, 6900)})
    End Sub

    <Fact>
    Public Sub End_slots_share_the_depth_evenly_and_back_slots_are_as_many_as_fit_centred()
        Dim db = NewDrawing()
        Dim low = Poly(True, 0, 0, 1000, 0, 1000, 570, 0, 570)
        Dim sdc As New newSCBT()
        WithSettings(Settings, AddressOf sdc.public_value)
        sdc.openW(low, Poly(True, 20, 20, 980, 20, 980, 550, 20, 550), New Point3d(2000, 0, 0), New List(Of Polyline), New List(Of Polyline))
        ' Side panel 1's top edge: 3 slots 15 wide (12 + clearance 3), 8.5 from each end, 134 apart.
        Assert.Equal({2008.5, 2142.5, 2276.5}, Slots(db, y:=570).Where(Function(p) p.X < 2300).Select(Function(p) p.X))
        ' Its back edge: 6 slots at spacing 100 would need 572 of the 570, so 5, with 55 left at each end.
        Assert.Equal({55.0, 167, 279, 391, 503}, Slots(db, x:=2300).Select(Function(p) p.Y))
    End Sub

    <Fact>
    Public Sub With_Nob_there_is_no_back_panel_and_the_back_edges_are_straight()
        Dim db = NewDrawing()
        Add(db, Outer, Inner, Shelf, Upright)
        Dim sdc As New newSCBT()
        WithSettings(Settings, AddressOf sdc.public_value)
        sdc.Nob = True
        sdc.openW(Outer, Inner, New Point3d(2000, 0, 0), New List(Of Polyline) From {Shelf}, New List(Of Polyline) From {Upright})
        Assert.Equal({"2000,600 300", "2000,0 600", "2600,600 300", "2600,0 600",
                      "3200,960 300", "3200,0 960", "3800,960 300", "3800,0 960",
                      "4700,470 300", "4700,0 470", "5300,560 300", "5300,0 560"}, Dims(db))
        Dim lines = All(Of Line)(db).Select(Function(l) $"{l.StartPoint.X},{l.StartPoint.Y} {l.EndPoint.X},{l.EndPoint.Y}").ToList()
        Assert.Contains("2300,0 2300,600", lines)
        Assert.Contains("2600,0 2600,600", lines)
        Assert.Contains("4700,0 4700,470", lines)
        Assert.Contains("5300,0 5300,560", lines)
        Assert.DoesNotContain(All(Of Polyline)(db), Function(p) p.GeometricExtents.MaxPoint.X - p.GeometricExtents.MinPoint.X = 5)
    End Sub

    <Fact>
    Public Sub An_upright_s_back_panel_holes_sit_under_it_when_the_left_and_bottom_gaps_differ()
        Dim db = NewDrawing()
        Dim sdc As New newSCBT()
        WithSettings(Settings, AddressOf sdc.public_value)
        ' Gaps left 30 and bottom 20, as in openW's own example; the upright is 490 to 510 in the outline.
        sdc.openW(Outer, Poly(True, 30, 20, 970, 20, 970, 580, 30, 580), New Point3d(2000, 0, 0), New List(Of Polyline), New List(Of Polyline) From {Upright})
        Dim back = All(Of RotatedDimension)(db).First(Function(d) d.Measurement = 1000).XLine1Point
        Dim holes = All(Of Polyline)(db).Where(Function(p) p.Closed AndAlso p.GeometricExtents.MinPoint.X > back.X AndAlso p.GeometricExtents.MaxPoint.X < back.X + 1000).ToList()
        Assert.Equal(5, holes.Count)
        Assert.All(holes, Sub(h) Assert.Equal(back.X + 500, (h.GeometricExtents.MinPoint.X + h.GeometricExtents.MaxPoint.X) / 2, 6))
    End Sub

    <Fact>
    Public Sub Solid_cabinet_lays_its_panels_out_from_the_picked_point_with_each_gap_on_its_own_side()
        Dim db = NewDrawing()
        Dim sc As New velriria.SoftKey.Solid_cabinet()
        WithSettings(Settings, AddressOf sc.public_value)
        sc.Startpoint = New Point3d(2000, 0, 0)
        ' FindPolyline's order for an outer 1000 x 600 and an inner 950 x 540 with gaps left 20, right 30, top 20, bottom 40.
        sc.Left(600, 1000, 540, 950, 20, 30, 20, 40)
        sc.right(600, 1000, 540, 950, 20, 30, 20, 40)
        sc.up(600, 1000, 540, 950, 20, 30, 20, 40)
        sc.lower(600, 1000, 540, 950, 20, 30, 20, 40)
        sc.borban(600, 1000, 540, 950, 20, 30, 20, 40)
        ' Left panel, right panel past the back panel, top and bottom panels over and under the back panel, back panel.
        Assert.Equal({"2000,300 295", "2000,-300 600", "3905,300 295", "3905,-300 600", "2600,900 950", "2600,605 295",
                      "2600,-605 950", "2600,-605 295", "2600,300 1000", "2600,-300 600"}, Dims(db))
        ' The top and bottom panels' right end tabs reach the right gap past the end; the right panel's bottom notch is the bottom gap deep.
        Dim open = All(Of Polyline)(db).Where(Function(p) Not p.Closed).Select(Function(p) p.GeometricExtents).ToList()
        Assert.Equal(3580.0, open.Where(Function(e) e.MinPoint.Y > 600).Max(Function(e) e.MaxPoint.X))
        Assert.Equal(3580.0, open.Where(Function(e) e.MaxPoint.Y < -600).Max(Function(e) e.MaxPoint.X))
        Assert.Contains(open, Function(e) e.MinPoint.X > 3900 AndAlso e.MinPoint.Y = -300 AndAlso e.MaxPoint.Y = -260)
    End Sub

    <Fact>
    Public Sub Decimal_settings_read_the_same_under_a_comma_culture()
        WithCommaDecimals(Sub()
                              Dim sdc As New newSCBT()
                              WithSettings(Settings, AddressOf sdc.public_value)
                              ' setting.xml's 0.1, not 1.
                              Assert.Equal({0.1, 0.1}, {sdc.HK, sdc.HK_HK})
                          End Sub)
    End Sub

    <Fact>
    Public Sub Fewer_than_three_polylines_are_refused()
        Dim db = NewDrawing("ALL", "2000,0")
        Add(db, Outer, Inner)
        Dim shown = Said(Sub() WithSettings(Settings, AddressOf New newSCBT().runScbt))
        Assert.Contains("图形有误", shown)
        Assert.DoesNotContain("请选择放置位置", shown)
        Assert.Equal(2, All(Of Entity)(db).Count)
    End Sub
End Class
