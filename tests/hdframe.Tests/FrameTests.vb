Imports System.IO
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports hdframe

''' <summary>HDFM and CreateBlockFromSelection, run through the host; both write Frame.dwg beside the DLL, which the tests put back.</summary>
Public Class FrameTests
    Public Sub New()
        ' Registers the assembly holding Frame so Host.Execute can run HDFM and
        ' CreateBlockFromSelection by name.
        Host.Register(GetType(Frame).Assembly)
    End Sub

    ''' <summary>A 420 x 297 frame with a label box "#展开图#" and a label no reader knows.</summary>
    Private Function FrameDrawing(labels As String()) As Database
        Dim db = NewDrawing()
        ' A 420 × 297 border and a line across it at y 50.
        Add(db, Poly(True, 0, 0, 420, 0, 420, 297, 0, 297), New Line(New Point3d(0, 50, 0), New Point3d(420, 50, 0)))
        Dim x = 60.0
        For Each l In labels
            ' Each label gets an 80 × 20 box centred on x at y 15 to 35. The boxes are 150 apart,
            ' starting at x 60.
            Dim box = Poly(True, x - 40, 15, x + 40, 15, x + 40, 35, x - 40, 35)
            ' The box and its text share colour 199.
            box.ColorIndex = 199
            Add(db, box, New MText With {.Location = New Point3d(x, 25, 0), .Contents = l, .ColorIndex = 199})
            x += 150
        Next
        ' Queues ALL for the command's selection prompt.
        Host.Feed("ALL")
        Return db
    End Function

    ''' <summary>Runs body, then puts back the Frame.dwg and Frame.xml found beside the DLL (JM with Useframe=1 reads them).</summary>
    Private Sub KeepFrame(body As Action)
        ' The nested KeepFile calls put back both Frame.dwg and Frame.xml, even though only the
        ' body writes them.
        KeepFile(Path.Combine(Dir, "Frame.dwg"), Sub() KeepFile(Path.Combine(Dir, "Frame.xml"), body))
    End Sub

    Private Shared Function HasFrameBlock(db As Database) As Boolean
        Using tr = db.TransactionManager.StartTransaction()
            ' The block is looked up by its name Frame in the current drawing's block table.
            Return CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable).Has("Frame")
        End Using
    End Function

    <Fact>
    Public Sub HDFM_saves_the_frame_and_its_label_boxes()
        KeepFrame(Sub()
                      Dim db = FrameDrawing({"#展开图#", "#图号 A#"})
                      Host.Execute("HDFM")
                      Assert.True(HasFrameBlock(db))
                      Dim saved As New Database(False, True)
                      ' Database(False, True) starts an empty database with no document, into
                      ' which the saved Frame.dwg is read.
                      saved.ReadDwgFile(Path.Combine(Dir, "Frame.dwg"), FileShare.Read, True, "")
                      Assert.Equal(2, All(Of Entity)(saved).Count)
                      ' 210,148.5 is the centre of the 420 × 297 border.
                      Assert.Equal(New Point3d(210, 148.5, 0), saved.Insbase)
                      Dim xml = XDocument.Load(Path.Combine(Dir, "Frame.xml")).Root
                      Assert.Equal("420", xml.@W)
                      Dim open = xml.Element("Open")
                      ' The unfold box centre 60,25 measured from the centre 210,148.5: 60 - 210 =
                      ' -150 and 25 - 148.5 = -123.5.
                      Assert.Equal("-150", open.@pX)
                      Assert.Equal("-123.5", open.@pY)
                      Assert.Equal(2, xml.Elements().Count())   ' the unknown label does not break the file
                  End Sub)
    End Sub

    <Fact>
    Public Sub HDFM_without_an_unfold_box_changes_nothing()
        ' The only label box is 材质, so there is no unfold box and no Frame block is created.
        Dim db = FrameDrawing({"#材质#"})
        Host.Execute("HDFM")
        Assert.False(HasFrameBlock(db))
    End Sub

    <Fact>
    Public Sub CreateBlockFromSelection_makes_the_block_around_the_view_window()
        KeepFrame(Sub()
                      Dim db = NewDrawing()
                      Dim window = Poly(True, 10, 60, 300, 60, 300, 280, 10, 280)
                      ' Colour 5 (blue) marks the view window, 10 to 300 by 60 to 280.
                      window.ColorIndex = 5
                      Add(db, Poly(True, 0, 0, 420, 0, 420, 297, 0, 297), window)
                      Host.Feed("ALL")
                      Host.Execute("CreateBlockFromSelection")
                      Assert.True(HasFrameBlock(db))
                      Dim saved As New Database(False, True)
                      saved.ReadDwgFile(Path.Combine(Dir, "Frame.dwg"), FileShare.Read, True, "")
                      ' 155,170 is the window's centre: (10 + 300) / 2 and (60 + 280) / 2.
                      Assert.Equal(New Point3d(155, 170, 0), saved.Insbase)
                  End Sub)
    End Sub
End Class
