Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports obmelia.PrileNor

Partial Public Class Sheet_Metal
    ''' <summary>
    ''' 折弯示意图 with arrow labels (箭头标注): the section's face outline, scaled so that its longer
    ''' side is a third of length and standing above center, with a leader and the real length at
    ''' every straight segment. The entities are not in the drawing yet.
    ''' </summary>
    Public Function indicate(ByVal poly As PolyPT, ByVal center As Point3d, ByVal length As Double) As List(Of Entity)
        Dim ents As New List(Of Entity)
        Dim h As Double
        Dim labels As List(Of textANDline) = SchematicOf(poly, center, length, ents, h, New List(Of Line))
        AdjustLinePoints(labels, h * 2)
        For Each item As textANDline In labels
            Dim ldr As New Leader
            ldr.AppendVertex(item.linePT)
            ldr.AppendVertex(item.textPT)
            ldr.Dimasz = h / 2
            ents.Add(ldr)
            Dim txt As New MText
            txt.Location = item.textPT
            txt.TextHeight = h
            txt.Attachment = AttachmentPoint.MiddleCenter
            txt.Contents = item.text
            ents.Add(txt)
        Next
        For Each ent As Entity In ents
            ent.Layer = layerName4
            ent.ColorIndex = If(TypeOf ent Is MText, acColor_BZWZ, acColor_BZX)
        Next
        Return ents
    End Function

    ''' <summary>
    ''' 折弯示意图 with linear dimensions (线性标注): the same outline, with a dimension along every
    ''' straight segment that shows the segment's real length.
    ''' </summary>
    Public Function newindicate(ByVal poly As PolyPT, ByVal center As Point3d, ByVal length As Double) As List(Of Entity)
        Dim ents As New List(Of Entity)
        Dim h As Double
        Dim segs As New List(Of Line)
        Dim labels As List(Of textANDline) = SchematicOf(poly, center, length, ents, h, segs)
        For k As Integer = 0 To labels.Count - 1
            Dim item As textANDline = labels(k)
            Dim seg As Line = segs(k)
            Dim dimLine As Point3d = item.linePT + (item.textPT - item.linePT).GetNormal() * h * 2
            Dim dm As New RotatedDimension(seg.Angle, seg.StartPoint, seg.EndPoint, dimLine, item.text, ObjectId.Null)
            dm.Dimtxt = h
            dm.Dimasz = h / 2
            dm.TextPosition = item.textPT
            dm.Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_BZX)
            dm.Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_BZWZ)
            dm.Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_CCJX)
            ents.Add(dm)
        Next
        For Each ent As Entity In ents
            ent.Layer = layerName4
            If TypeOf ent Is Polyline Then ent.ColorIndex = acColor_BZX
        Next
        Return ents
    End Function

    ''' <summary>
    ''' Adds the scaled face outline to ents and returns one label per straight segment: its real
    ''' length (rounded like the unfolding, Precision + 1 places), the segment's midpoint and a
    ''' point 3h out from the outline's middle; segs gets the scaled segments alike. h is the text height, length / 50.
    ''' </summary>
    Private Function SchematicOf(ByVal poly As PolyPT, ByVal center As Point3d, ByVal length As Double, ents As List(Of Entity), ByRef h As Double, segs As List(Of Line)) As List(Of textANDline)
        Dim labels As New List(Of textANDline)
        Dim shape As Polyline = poly.Poly_red.Clone()
        Dim box As Extents3d = shape.GeometricExtents
        Dim size As Double = Math.Max(box.MaxPoint.X - box.MinPoint.X, box.MaxPoint.Y - box.MinPoint.Y)
        If size = 0 Or length <= 0 Then Return labels
        h = length / 50
        Dim s As Double = length / 3 / size
        Dim mid As New Point3d((box.MinPoint.X + box.MaxPoint.X) / 2, (box.MinPoint.Y + box.MaxPoint.Y) / 2, 0)
        Dim target As New Point3d(center.X, center.Y + h * 5 + (box.MaxPoint.Y - box.MinPoint.Y) * s / 2, 0)
        shape.TransformBy(Matrix3d.Displacement(target - mid) * Matrix3d.Scaling(s, mid))
        ents.Add(shape)
        Dim last As Integer = If(shape.Closed, shape.NumberOfVertices - 1, shape.NumberOfVertices - 2)
        For i As Integer = 0 To last
            If poly.Poly_red.GetBulgeAt(i) = 0 Then
                Dim j As Integer = (i + 1) Mod shape.NumberOfVertices
                Dim real As Double = poly.Poly_red.GetPoint3dAt(i).DistanceTo(poly.Poly_red.GetPoint3dAt(j))
                Dim a As Point3d = shape.GetPoint3dAt(i)
                Dim b As Point3d = shape.GetPoint3dAt(j)
                If real > 0 Then
                    Dim m As New Point3d((a.X + b.X) / 2, (a.Y + b.Y) / 2, 0)
                    Dim n As New Vector3d(a.Y - b.Y, b.X - a.X, 0)
                    n = n.GetNormal()
                    If n.DotProduct(m - target) < 0 Then n = -n
                    Dim item As New textANDline(Math.Round(real, Precision + 1).ToString(), m + n * h * 3, m)
                    labels.Add(item)
                    segs.Add(New Line(a, b))
                End If
            End If
        Next
        Return labels
    End Function
End Class
