''' <summary>
''' Shows a coloured form at a fixed spot and pumps messages for two seconds so it can appear and
''' paint. It then checks that GetWindowRect reports the form's width and that both capture methods
''' give the back colour at the centre.
''' </summary>
Public Class CaptureTests

    <Fact>
    Public Sub CapturesAShownForm()
        Using form As New Form With {.BackColor = Color.FromArgb(0, 128, 64), .StartPosition = FormStartPosition.Manual, .Location = New Point(20, 20)}
            form.Show()
            Dim until As Date = Now.AddSeconds(2)
            While Now < until
                Application.DoEvents()
            End While
            Dim rect As Rectangle = User32.GetWindowRect(form.Handle)
            Assert.Equal(form.Width, rect.Width)
            For Each shot As Bitmap In {Gdi32.WindowToImage(form), Gdi32.WindowToImageXP(form)}
                Assert.Equal(form.BackColor.ToArgb, shot.GetPixel(form.Width \ 2, form.Height \ 2).ToArgb)
            Next
        End Using
    End Sub

End Class
