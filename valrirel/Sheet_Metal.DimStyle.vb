' Sets the dimension style and per-dimension overrides for dimensions being drawn, and finds the
' smallest vertex-to-vertex distance between two polylines. GETdimStyle_Layer takes a style name
' from F15textbox4 for Type 2 or F15textbox5 for Type 1. If that name is empty or absent, it makes
' "CalbeTor" current and writes layer, scale, lineweight, precision, zero suppression, colours and
' linetype onto the dimension itself; otherwise it only sets DIMSCALE on the named style record
' and makes that style current. Both style methods read fields shared across the partial class
' (Bylayer3, F6checkbox1, layerName4, the acColor_ values) and must run inside an open transaction
' on db.
Option Explicit On
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO.Path

Partial Public Class Sheet_Metal

    ''' <summary>
    ''' Compares every vertex of poly1 with every vertex of poly2, so cost grows as the product of
    ''' the vertex counts, and points along segments between vertices are not measured. Example:
    ''' vertices (0,0),(10,0) against (3,4),(20,0) give 5, 20, about 8.06 and 10, so 5 is returned.
    ''' If either polyline has no vertices, Double.MaxValue comes back unchanged.
    ''' </summary>
    Private Function FindMinDistanceBetweenPolylines(poly1 As Polyline, poly2 As Polyline) As Double
        ' 初始化最小距离为一个较大值
        Dim minDistance As Double = Double.MaxValue

        ' 遍历多段线1的每个顶点
        For i As Integer = 0 To poly1.NumberOfVertices - 1
            Dim pt1 As Point3d = poly1.GetPoint3dAt(i) ' 获取多段线1的顶点

            ' 遍历多段线2的每个顶点
            For j As Integer = 0 To poly2.NumberOfVertices - 1
                Dim pt2 As Point3d = poly2.GetPoint3dAt(j) ' 获取多段线2的顶点

                ' 计算点1和点2之间的距离
                Dim distance As Double = pt1.DistanceTo(pt2)

                ' 如果当前距离小于最小距离，则更新最小距离
                If distance < minDistance Then
                    minDistance = distance
                End If
            Next
        Next

        ' 返回最小距离
        Return minDistance
    End Function

    ''' <summary>
    ''' 符号样式更改（参照）
    ''' </summary>
    Public Function GETdimStyle_Layer(ACDim As RotatedDimension, acTrans As Transaction, db As Database, Type As Integer) As RotatedDimension '符号
        ' Any Type other than 1 or 2 touches nothing and returns the dimension as passed.
        Dim acDimStyleTbl As DimStyleTable

        acDimStyleTbl = acTrans.GetObject(db.DimStyleTableId, OpenMode.ForRead)

        If Type = 2 Then
            ' The fallback to "CalbeTor" also runs when a name is set but not in the drawing.
            ' "CalbeTor" must exist, or the table lookup throws.
            If F15textbox4 = "" Or Not acDimStyleTbl.Has(F15textbox4) Then
                ' Only the fallback path moves the dimension to layerName4; with a named style its
                ' layer is left alone.
                ACDim.Layer = layerName4
                Dim acDimStyleTblRec As DimStyleTableRecord
                acDimStyleTblRec = acTrans.GetObject(acDimStyleTbl("CalbeTor"), OpenMode.ForWrite)
                ' Assigning db.Dimstyle changes the current style of the whole drawing, not just
                ' this dimension.
                db.Dimstyle = acDimStyleTblRec.ObjectId

                ' 设置DIMSCALE使用100%
                ACDim.Dimscale = 1.0
                ' 设置DIMTWLD使用0.5
                ACDim.Dimlwd = 50
                ACDim.Dimdec = 4 ' 这是小数位数割成4
                ' DIMZIN 8 drops trailing zeros, so with four decimals 12.5000 is shown as 12.5.
                ACDim.Dimzin = 8

                If Bylayer3 = False Then

                    ' The three ACI indexes set, in order, the dimension line, text and extension
                    ' line colours.
                    ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)
                    ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)
                    ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)

                    If F6checkbox1 = True Then
                        ACDim.Linetype = "ACAD_ISO03W100"
                    End If

                    If F6checkbox1 = False Then
                        ACDim.Linetype = "Continuous"
                    End If
                End If

                If Bylayer3 = True Then

                    ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Linetype = "ByLayer"

                End If
            Else
                Dim acDimStyleTblRec As DimStyleTableRecord
                ' DIMSCALE is written on the style record, so every dimension using that style is
                ' affected; no overrides are put on this dimension.
                acDimStyleTblRec = acTrans.GetObject(acDimStyleTbl(F15textbox4), OpenMode.ForWrite)
                ' 设置DIMSCALE使用100%
                acDimStyleTblRec.Dimscale = 1.0

                db.Dimstyle = acDimStyleTblRec.ObjectId

            End If
        End If
        If Type = 1 Then
            ' Same fallback as Type 2 except for two decimal places and a linetype fixed to
            ' Continuous when colours are not ByLayer.
            If F15textbox5 = "" Or Not acDimStyleTbl.Has(F15textbox5) Then
                Dim acDimStyleTblRec As DimStyleTableRecord
                acDimStyleTblRec = acTrans.GetObject(acDimStyleTbl("CalbeTor"), OpenMode.ForWrite)
                db.Dimstyle = acDimStyleTblRec.ObjectId

                ACDim.Layer = layerName4
                ' 设置DIMSCALE使用100%
                ACDim.Dimscale = 1.0
                ' 设置DIMTWLD使用0.5
                ACDim.Dimlwd = 50
                ACDim.Dimdec = 2 ' 这是小数位数割成2
                ACDim.Dimzin = 8

                If Bylayer3 = False Then


                    ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)
                    ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)
                    ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)
                    ACDim.Linetype = "Continuous"

                End If

                If Bylayer3 = True Then

                    ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Linetype = "ByLayer"

                End If

            Else
                Dim acDimStyleTblRec As DimStyleTableRecord
                acDimStyleTblRec = acTrans.GetObject(acDimStyleTbl(F15textbox5), OpenMode.ForWrite)
                ' 设置DIMSCALE使用100%
                acDimStyleTblRec.Dimscale = 1.0
                db.Dimstyle = acDimStyleTblRec.ObjectId
            End If
        End If

        Return ACDim
    End Function

    ''' <summary>
    ''' Always uses "CalbeTor" and the ACI colours, whatever Bylayer3 holds, and leaves the layer
    ''' unchanged.
    ''' </summary>
    Public Function GETdimStyle(ACDim As Dimension, acTrans As Transaction, db As Database) As Dimension
        ' Takes the base Dimension type, so any dimension kind can be passed; the same object is
        ' returned after its overrides are set.
        Dim acDimStyleTbl As DimStyleTable

        acDimStyleTbl = acTrans.GetObject(db.DimStyleTableId, OpenMode.ForRead)
        Dim acDimStyleTblRec As DimStyleTableRecord
        acDimStyleTblRec = acTrans.GetObject(acDimStyleTbl("CalbeTor"), OpenMode.ForWrite)
        db.Dimstyle = acDimStyleTblRec.ObjectId

        ' 设置DIMSCALE使用100%
        ACDim.Dimscale = 1.0
        ' 设置DIMTWLD使用0.5
        ACDim.Dimlwd = 50
        ACDim.Dimdec = 2 ' 这是小数位数割成2
        ACDim.Dimzin = 8

        ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)
        ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)
        ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)

        If F6checkbox1 = True Then
            ACDim.Linetype = "ACAD_ISO03W100"
        End If
        If F6checkbox1 = False Then
            ACDim.Linetype = "Continuous"
        End If

        Return ACDim
    End Function

End Class
