Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class Sheet_Metal
    ''' <summary>
    ''' Loads the fields from setting.xml (through GT) and aci_colors.csv beside the DLL, the way the
    ''' sibling loaders of the other parts do, and makes sure the drawing has the layers and the
    ''' "CalbeTor" dimension style the unfolding uses.
    ''' </summary>
    Public Sub parameter()
        ' Every public Boolean field starts False; the settings below set those that are on.
        For Each f As FieldInfo In Me.GetType().GetFields(BindingFlags.Instance Or BindingFlags.Public)
            ' The Select Case blocks below only ever set one flag to True and never clear the
            ' others, so without this reset a flag set by an earlier call on the same instance
            ' would stay True next to the new choice. Non-Boolean fields are not reset here.
            If f.FieldType Is GetType(Boolean) Then f.SetValue(Me, False)
        Next

        ' LoadAciColorsFromFile throws when aci_colors.csv is missing, so the method stops here
        ' before any style or layer is created. The table is read once and shared by every colour
        ' lookup below.
        Dim aciColors As Dictionary(Of Integer, System.Drawing.Color) = LoadAciColorsFromFile(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "aci_colors.csv"))
        ' Each colour setting must be "R,G,B" text with three integers. An empty or missing value
        ' makes the parse in FindAciIndexByRgb throw. A value with no exact entry takes the
        ' nearest ACI index.
        acColor_JG = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color1"))
        acColor_KKK = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color2"))
        acColor_DB = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color3"))
        acColor_PC = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color4"))
        acColor_PC_fan = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color5"))
        acColor_JD = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color6"))
        acColor_BZWZ = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color7"))
        acColor_BZX = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color8"))
        acColor_CCJX = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color9"))
        acColor_BQ = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color10"))
        SNcolor = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color11"))
        DPColor1 = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "DPColor1"))
        DPColor2 = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "DPColor2"))
        DPColor3 = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "DPColor3"))
        ' An empty path2 reads the attribute on the Page17 element itself rather than on a child
        ' element.
        frameTEXTcolor = FindAciIndexByRgb(aciColors, GT.GETstring("Page17", "", "Color"))

        ' Names may be empty; the layer loop at the end skips empty names, so no layer is created
        ' for them.
        layerName1 = GT.GETstring("Page6", "Layer", "Layer1")
        layerName2 = GT.GETstring("Page6", "Layer", "Layer2")
        layerName3 = GT.GETstring("Page6", "Layer", "Layer3")
        layerName4 = GT.GETstring("Page6", "Layer", "Layer4")
        Bylayer1 = GT.GETBoolean("Page6", "Layer", "Bylayer1")
        Bylayer2 = GT.GETBoolean("Page6", "Layer", "Bylayer2")
        Bylayer3 = GT.GETBoolean("Page6", "Layer", "Bylayer3")
        Bylayer4 = GT.GETBoolean("Page6", "Layer", "Bylayer4")
        DPlayerName1 = GT.GETstring("Page6", "Deepen", "Layer1")
        DPlayerName2 = GT.GETstring("Page6", "Deepen", "Layer2")
        DPlayerName3 = GT.GETstring("Page6", "Deepen", "Layer3")

        ' These three flags are True only when the attribute text is exactly "1".
        Dash = GT.GETBoolean("Page6", "", "Dottedline")
        F6checkbox1 = GT.GETBoolean("Page6", "", "Dimdottedline")
        DIMdz = GT.GETBoolean("Page6", "", "lineDZ")
        ' GETdouble gives 0 for a missing or unparsable value, so an absent setting reads as 0
        ' rather than failing.
        M304bz = GT.GETdouble("Page6", "", "M304")
        segmentation = GT.GETdouble("Page6", "", "Cssmt")
        EXvalue1 = GT.GETdouble("Page6", "EXlength", "Value1")
        EXvalue2 = GT.GETdouble("Page6", "EXlength", "Value2")
        EXvalue3 = GT.GETdouble("Page6", "EXlength", "Value3")
        ' Only "1" or "2" sets a flag; any other text leaves both EXone and EXtwo False from the
        ' reset at the top.
        Select Case GT.GETstring("Page6", "EXlength", "STEN")
            Case "1"
                EXone = True
            Case "2"
                EXtwo = True
        End Select
        EXlineK = GT.GETBoolean("Page6", "EXlength", "Cut")
        EXoneORtwo = GT.GETBoolean("Page6", "EXlength", "Maxw")
        Garea = GT.GETBoolean("Page6", "Label", "Area")
        ' Type 2 dimensions (grooves) and Type 1 dimensions (the part) in GETdimStyle_Layer.
        F15textbox4 = GT.GETstring("Page6", "Quote", "DIMPC")
        F15textbox5 = GT.GETstring("Page6", "Quote", "DIMlaser")

        ' Any material other than "304" is 201.
        If GT.GETstring("Home", "", "Material") = "304" Then
            M304 = True
        Else
            M201 = True
        End If
        paoyu = GT.GETdouble("Home", "Module2", "RMthickness")
        value_K = GT.GETdouble("Home", "Module2", "K")
        NOpc = GT.GETBoolean("Home", "Module2", "NOpc")
        DYpy = GT.GETBoolean("Home", "Module2", "RMdmc")
        ' "1" picks K and "2" picks TH; any other value leaves both False.
        Select Case GT.GETstring("Home", "Module2", "KandTH")
            Case "1"
                KorTH_K = True
            Case "2"
                KorTH_TH = True
        End Select
        NOpc_TH = GT.GETdouble("Home", "Module2", "Multiple")
        Half = GT.GETBoolean("Home", "Module2", "Half")

        ' Page13: the sections drawn without a note (双截面设置).
        HAHA = GT.GETBoolean("Page13", "", "Haha")
        angle1 = GT.GETdouble("Page13", "", "angle1")
        angle2 = GT.GETdouble("Page13", "", "angle2")
        lenght = GT.GETdouble("Page13", "", "Length")
        ' Side codes as GETopenPOLY numbers them: 上 1, 下 2, 左 3, 右 4.
        Select Case GT.GETstring("Page13", "", "Chamfer")
            Case "1"
                up_K = True
            Case "2"
                lower_K = True
            Case "3"
                left_K = True
            Case "4"
                right_k = True
        End Select
        ' "1" sets DYlength and "2" sets DYlength_line; other values leave both False.
        Select Case GT.GETstring("Page13", "", "Ldmc")
            Case "1"
                DYlength = True
            Case "2"
                DYlength_line = True
        End Select

        ZDBlength = GT.GETdouble("Page15", "", "Value1")
        ZDBbj = GT.GETdouble("Page15", "", "Value2")
        FDBlength = GT.GETdouble("Page15", "", "Value3")
        FDBbj = GT.GETdouble("Page15", "", "Value4")
        ' Pcount becomes MAXnum, the number of parts per row in runJM's layout; a missing value
        ' reads as 0.
        MAXnum = GT.GETdouble("Page15", "", "Pcount")
        ' "1" or "2" chooses DIMstyl1 or DIMstyl2; otherwise neither is set.
        Select Case GT.GETstring("Page15", "", "Dim")
            Case "1"
                DIMstyl1 = True
            Case "2"
                DIMstyl2 = True
        End Select
        shiyi = GT.GETBoolean("Page15", "", "UseST")
        Useframe = GT.GETBoolean("Page15", "", "Useframe")
        ' Precision is an Integer field, so a fractional setting is rounded to a whole number on
        ' assignment.
        Precision = GT.GETdouble("Page15", "", "Precision")
        ' The unfolding code tests PrecisionINL = -1, the value of CInt(True).
        PrecisionINL = CInt(GT.GETBoolean("Page15", "", "PrecisionINL"))

        ' Totals and spacing start anew on every run.
        AllArea = 0
        AllPCL = 0
        jianju_X = 0
        jianju_Y = 0

        ' The style and layers go into the active drawing only, inside one transaction that is
        ' committed at the end.
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim dimStyles As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
            ' An existing "CalbeTor" style is left untouched, so changed colour settings do not
            ' reach a style already in the drawing.
            If Not dimStyles.Has("CalbeTor") Then
                ' Text height 20, two decimal places, and Dimzin 8 to suppress trailing zeros.
                ' Dimension lines use acColor_BZX, text uses acColor_BZWZ, and extension lines use
                ' acColor_CCJX.
                Dim style As New DimStyleTableRecord With {
                    .Name = "CalbeTor",
                    .Dimtxt = 20,
                    .Dimscale = 1,
                    .Dimlwd = 50,
                    .Dimdec = 2,
                    .Dimzin = 8,
                    .Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_BZX),
                    .Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_BZWZ),
                    .Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_CCJX)
                }
                ' The table was opened ForRead, and Add needs it open for write. It is upgraded
                ' only when something is actually added.
                dimStyles.UpgradeOpen()
                dimStyles.Add(style)
                ' The transaction takes charge of the new record; it becomes part of the drawing
                ' only on commit.
                tr.AddNewlyCreatedDBObject(style, True)
            End If
            Dim layers As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
            For Each name As String In {layerName1, layerName2, layerName3, layerName4, DPlayerName1, DPlayerName2, DPlayerName3}
                ' VB compares Nothing as equal to "", so a name left as Nothing by a failed
                ' settings read is skipped too.
                If name <> "" AndAlso Not layers.Has(name) Then
                    ' New layers get only a name; colour, linetype and other properties keep the
                    ' record's defaults.
                    Dim layer As New LayerTableRecord With {.Name = name}
                    layers.UpgradeOpen()
                    layers.Add(layer)
                    tr.AddNewlyCreatedDBObject(layer, True)
                End If
            Next
            ' If anything above throws, the Using block disposes the transaction without
            ' committing, so neither the style nor any layer is kept.
            tr.Commit()
        End Using
    End Sub
End Class
