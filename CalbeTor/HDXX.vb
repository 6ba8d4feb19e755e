Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' 微连断线 (micro-joints), sent by the main window: cuts a gap of the given width at the middle of
''' each straight side of each selected closed outline, so the laser leaves the part held in the sheet.
''' Each outline is replaced by the open pieces between its gaps; arc sides and sides no longer than
''' the gap are kept whole.
''' </summary>
Public Class MicroJoint
    <CommandMethod("HDXX")>
    Public Sub HDXX()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim filter As New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "LWPOLYLINE")})
        Dim sel = ed.GetSelection(New PromptSelectionOptions With {.MessageForAdding = "请选择轮廓: "}, filter)
        If sel.Status <> PromptStatus.OK Then Return
        Dim wo As New PromptDoubleOptions("请输入断线宽度: ") With {.AllowNegative = False, .AllowZero = False}
        Dim wr = ed.GetDouble(wo)
        If wr.Status <> PromptStatus.OK Then Return
        Dim w As Double = wr.Value
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
            For Each id As ObjectId In sel.Value.GetObjectIds()
                Dim pl As Polyline = tr.GetObject(id, OpenMode.ForRead)
                If Not pl.Closed Then Continue For
                Dim n = pl.NumberOfVertices
                Dim gaps As New List(Of Integer)
                For i = 0 To n - 1
                    If pl.GetBulgeAt(i) = 0 AndAlso pl.GetPoint2dAt(i).GetDistanceTo(pl.GetPoint2dAt((i + 1) Mod n)) > w Then gaps.Add(i)
                Next
                If gaps.Count = 0 Then Continue For
                ' Each piece runs from the far end of one gap, through the vertices, to the near end of the next.
                For k = 0 To gaps.Count - 1
                    Dim s = gaps(k), e = gaps((k + 1) Mod gaps.Count)
                    Dim piece As New Polyline()
                    piece.SetPropertiesFrom(pl)
                    piece.AddVertexAt(0, GapEnd(pl, s, w, 1), 0, 0, 0)
                    Dim j = s
                    Do
                        j = (j + 1) Mod n
                        piece.AddVertexAt(piece.NumberOfVertices, pl.GetPoint2dAt(j), pl.GetBulgeAt(j), 0, 0)
                    Loop Until j = e
                    piece.AddVertexAt(piece.NumberOfVertices, GapEnd(pl, e, w, -1), 0, 0, 0)
                    piece.Elevation = pl.Elevation
                    ms.AppendEntity(piece)
                    tr.AddNewlyCreatedDBObject(piece, True)
                Next
                pl.UpgradeOpen()
                pl.Erase()
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>The end of the gap on side i: half the width past its middle (side +1) or before it (side -1).</summary>
    Private Function GapEnd(pl As Polyline, i As Integer, w As Double, side As Integer) As Point2d
        Dim a = pl.GetPoint2dAt(i), b = pl.GetPoint2dAt((i + 1) Mod pl.NumberOfVertices)
        Dim t = 0.5 + side * w / 2 / a.GetDistanceTo(b)
        Return New Point2d(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t)
    End Function
End Class
