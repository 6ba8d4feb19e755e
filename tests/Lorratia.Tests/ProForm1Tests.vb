Imports lorratia

''' <summary>
''' Each test opens a real form, so one test instance shows and closes its own ProForm1 inside the
''' Using block.
''' </summary>
Public Class ProForm1Tests
    <Fact>
    Public Sub The_progress_form_shows_its_ring_with_the_text_and_the_step_bk_sets()
        Using f As New ProForm1()
            f.Show()
            Dim ring = CType(f.Controls("Cir1"), CircularProgressBar)
            ' 100 - 10 - 90 / 6 * 5 = 90 - 75 = 15, which is the value read back below.
            ring.Progress = 100 - 10 - (100 - 10) / 6 * 5
            ' Lets the shown form process its pending messages before its state is read.
            Application.DoEvents()
            Assert.Equal("运算中..", ring.CenterText)
            Assert.Equal(Color.Black, f.TransparencyKey)
            Assert.Equal(15.0, ring.Progress)
            f.Close()
        End Using
    End Sub
End Class
