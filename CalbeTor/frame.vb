' Adds an AutoCAD command that asks for a label and a positive height. It then draws a closed
' rectangle in model space, centred on a picked point, with the label centred inside it. Both
' shapes use colour 199. HDframe gathers the input and passes it to fr, which locks the document
' and does the point prompt and the drawing in one transaction. Cancelling any prompt ends the
' command without drawing anything.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Public Class frame
    ''' <summary>The typed command: asks for the label and its height, then places it as fr does.</summary>
    <CommandMethod("HDframe")>
    Public Sub HDframe()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim txt = ed.GetString(New PromptStringOptions("请输入文字: ") With {.AllowSpaces = True})
        If txt.Status <> PromptStatus.OK Then Exit Sub
        Dim h = ed.GetDouble(New PromptDoubleOptions("请输入文字高度: ") With {.AllowNegative = False, .AllowZero = False})
        If h.Status <> PromptStatus.OK Then Exit Sub
        fr(txt.StringResult, h.Value)
    End Sub

    Public Sub fr(txt As String, Texthight As Double)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Using doc.LockDocument
            Dim ppo As New PromptPointOptions("请选择放置位置: ")
            Dim ppr As PromptPointResult = ed.GetPoint(ppo)

            ' Leaving here still disposes the document lock through the Using block.
            If ppr.Status <> PromptStatus.OK Then Exit Sub
            Dim ptm As Point3d = ppr.Value
            Dim txtlength As Integer = txt.Length
            Dim W As Double
            Dim h As Double
            ' The two special labels get a square of 20 times the height. Other text gets a box
            ' sized by character count, not by measured width. For example, "ABC" at height 5
            ' gives W = 3·2·5 = 30 and h = 10.
            If txt = "#展开图#" Or txt = "#折弯示意图#" Then
                W = Texthight * 20
                h = Texthight * 20
            Else
                W = txtlength * 2 * Texthight
                h = Texthight * 2
            End If

            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim btb As BlockTable
                btb = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                btr = tr.GetObject(btb(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pyl As New Polyline()
                ' Vertices go around ptm from bottom-left to top-left, top-right and bottom-right.
                ' Closed = True then adds the fourth edge.
                pyl.AddVertexAt(0, New Point2d(ptm.X - W / 2, ptm.Y - h / 2), 0, 0, 0)
                pyl.AddVertexAt(1, New Point2d(ptm.X - W / 2, ptm.Y + h / 2), 0, 0, 0)
                pyl.AddVertexAt(2, New Point2d(ptm.X + W / 2, ptm.Y + h / 2), 0, 0, 0)
                pyl.AddVertexAt(3, New Point2d(ptm.X + W / 2, ptm.Y - h / 2), 0, 0, 0)
                pyl.ColorIndex = 199
                pyl.Closed = True
                btr.AppendEntity(pyl)


                ' Each new entity must be registered with the transaction after it is appended.
                ' Without Commit, disposing the transaction discards both entities.
                tr.AddNewlyCreatedDBObject(pyl, True)

                Dim mtext10 As New MText()
                mtext10.Location = ptm
                mtext10.TextHeight = Texthight
                mtext10.Contents = txt
                ' MiddleCenter places the text's centre at ptm, which matches the rectangle's
                ' centre.
                mtext10.Attachment = AttachmentPoint.MiddleCenter
                mtext10.ColorIndex = 199
                btr.AppendEntity(mtext10)
                tr.AddNewlyCreatedDBObject(mtext10, True)
                tr.Commit()
            End Using
        End Using

    End Sub
End Class
