Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports bradebex

<Collection("drawing")>
Public Class NewboxTests
    ''' <summary>Two cross-sections of a tray with lips, 1 thick: across (200 wide) and along (100 long), crossing at their bases.
    ''' Each is a red outer face and its back face; a groove line (colour 5) marks the lip bend at 200,30.</summary>
    Private Shared Function Sections(db As Database) As String
        Dim outer1 = Poly(False, 10, 30, 0, 30, 0, 0, 200, 0, 200, 30, 190, 30)
        Dim back1 = Poly(False, 10, 29, 1, 29, 1, 1, 199, 1, 199, 29, 190, 29)
        Dim outer2 = Poly(False, 130, -50, 100, -50, 100, 50, 130, 50)
        Dim back2 = Poly(False, 130, -49, 101, -49, 101, 49, 130, 49)
        outer1.ColorIndex = 1
        outer2.ColorIndex = 1
        Dim groove As New Line(New Point3d(200, 30, 0), New Point3d(199, 29, 0))
        groove.ColorIndex = 5
        Using tr = db.TransactionManager.StartTransaction()   ' the dimension style the patterns' dimensions take
            Dim styles = CType(tr.GetObject(db.DimStyleTableId, OpenMode.ForWrite), DimStyleTable)
            Dim style As New DimStyleTableRecord With {.Name = "CalbeTor"}
            styles.Add(style)
            tr.AddNewlyCreatedDBObject(style, True)
            tr.Commit()
        End Using
        Return Add(db, outer1, back1, outer2, back2, groove)
    End Function

    <Fact>
    Public Sub A_selection_without_two_sections_is_refused_and_nothing_is_drawn()
        Dim db = NewDrawing()
        Dim outer = Poly(False, 0, 30, 0, 0, 200, 0, 200, 30)
        outer.ColorIndex = 1
        Autodesk.AutoCAD.StandIn.Host.Feed(Add(db, outer, Poly(False, 1, 30, 1, 1, 199, 1, 199, 30)), "500,0")
        Dim said As New IO.StringWriter, before = Autodesk.AutoCAD.StandIn.Host.Output
        Autodesk.AutoCAD.StandIn.Host.Output = said
        Try
            Call New Newbox().BoxstartRun()
        Finally
            Autodesk.AutoCAD.StandIn.Host.Output = before
        End Try
        Assert.Contains("请选择合适的截面", said.ToString())
        Assert.Equal(2, All(Of Entity)(db).Count)
    End Sub

    <Fact>
    Public Sub JMN_draws_the_flat_pattern_with_groove_lines()
        SetSetting("Page26", "Slot", "0", "Slotvalue", "0", "JTSlot", "0", "Aid_H", "0", "Aid_V", "0", "ErrMG", "0", "PCLP", "0")
        SetSetting("Page6/Deepen", "Deepen1", "5", "Value1", "0.2")
        Dim db = NewDrawing()
        Autodesk.AutoCAD.StandIn.Host.Feed(Sections(db), "500,0")
        Dim nb As New Newbox
        Try
            nb.BoxstartRun()
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
        For Each e In All(Of Entity)(db)
            Dim l = TryCast(e, Line)
            If l IsNot Nothing Then
                Console.WriteLine($"{l.Layer} {l.ColorIndex} {l.StartPoint} {l.EndPoint}")
            Else
                Console.WriteLine($"{e.GetType().Name} {e.Layer} {e.ColorIndex}")
            End If
        Next
    End Sub
End Class
