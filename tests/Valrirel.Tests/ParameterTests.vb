Imports Autodesk.AutoCAD.DatabaseServices
Imports valrirel

Public Class ParameterTests
    <Fact>
    Public Sub parameter_loads_the_fields_and_a_missing_key_gives_the_default()
        Dim db = NewDrawing()
        Dim xml = Defaults()
        ' Material 304 sets M304 and clears M201.
        xml.<Home>.@Material = "304"
        xml.<Home>.<Module2>.@RMthickness = "0.6"
        xml.<Home>.<Module2>.@KandTH = "2"
        xml.<Page6>.<Color>.@Color1 = "250,0,0"
        xml.<Page6>.<Layer>.@Layer1 = "激光"
        xml.<Page6>.<Layer>.@Bylayer3 = "true"
        ' Assigning Nothing through the XML attribute property removes the attribute, so EXvalue2
        ' reads as 0.
        xml.<Page6>.<EXlength>.@Value2 = Nothing
        xml.<Page13>.@Chamfer = "3"
        xml.<Page15>.@Dim = "2"
        xml.<Page15>.@Precision = "2"
        xml.<Page15>.@PrecisionINL = "1"
        ' AllArea and jianju_X start non-zero so the test can show parameter() resetting them to
        ' 0, while Garea stays set.
        Dim sm As New Sheet_Metal With {.AllArea = 7, .jianju_X = 9, .Garea = True}
        WithSettings(xml, Sub() sm.parameter())
        Assert.True(sm.M304) : Assert.False(sm.M201)
        Assert.Equal(0.6, sm.paoyu) : Assert.Equal(0.33, sm.value_K)
        Assert.True(sm.KorTH_TH) : Assert.False(sm.KorTH_K)
        Assert.Equal(1, sm.acColor_JG)          ' the nearest ACI colour
        Assert.Equal(3, sm.acColor_PC)
        Assert.Equal("激光", sm.layerName1)
        Assert.False(sm.Bylayer3)               ' only "1" is on
        Assert.Equal(0.0, sm.EXvalue2)          ' missing
        Assert.Equal(8.0, sm.EXvalue1)
        Assert.True(sm.left_K)
        Assert.True(sm.DIMstyl2) : Assert.False(sm.DIMstyl1)
        Assert.True(sm.shiyi) : Assert.True(sm.Garea)
        Assert.Equal(5.0, sm.MAXnum)
        ' PrecisionINL 1 is read back as -1.
        Assert.Equal(2, sm.Precision) : Assert.Equal(-1, sm.PrecisionINL)
        Assert.Equal(0.0, sm.AllArea) : Assert.Equal(0.0, sm.jianju_X)
        ' parameter() also creates the named layer and the CalbeTor dimension style in the active
        ' drawing.
        Using tr = db.TransactionManager.StartTransaction()
            Assert.True(CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable).Has("激光"))
            Assert.True(CType(tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable).Has("CalbeTor"))
        End Using
    End Sub

    <Fact>
    Public Sub parameter_reads_decimal_settings_the_same_under_a_comma_culture()
        ' WithCommaDecimals runs the body under a culture whose decimal separator is a comma,
        ' where a culture-sensitive parse would misread 0.5.
        WithCommaDecimals(Sub()
                              NewDrawing()
                              Dim sm As New Sheet_Metal
                              WithSettings(Defaults(), Sub() sm.parameter())
                              ' setting.xml's 0.5, 0.33 and 0.85, not 5, 33 and 85.
                              Assert.Equal({0.5, 0.33, 0.85}, {sm.paoyu, sm.value_K, sm.NOpc_TH})
                          End Sub)
    End Sub

    <Fact>
    Public Sub GETvalue_takes_only_1_as_true_and_gives_0_for_a_number_it_cannot_read()
        ' A is 1, B is true, C is a decimal, D is not a number, and Missing is absent.
        Dim xml = <Setting><Page9 A="1" B="true" C="12.5" D="abc"/></Setting>
        Dim gt As New GETvalue
        WithSettings(xml,
            Sub()
                Assert.True(gt.GETBoolean("Page9", "", "A"))
                ' true in words does not count, and neither does a missing key.
                Assert.False(gt.GETBoolean("Page9", "", "B"))
                Assert.False(gt.GETBoolean("Page9", "", "Missing"))
                Assert.Equal(12.5, gt.GETdouble("Page9", "", "C"))
                ' An unreadable number gives 0, and a missing string gives an empty string.
                Assert.Equal(0.0, gt.GETdouble("Page9", "", "D"))
                Assert.Equal("", gt.GETstring("Page9", "", "Missing"))
            End Sub)
    End Sub
End Class
