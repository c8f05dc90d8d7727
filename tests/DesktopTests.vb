''' <summary>
''' Draws a red square on the screen and reads it back, both pixel by pixel and as a captured image.
''' It then checks that buffered blue pixels show only until Unbuffer restores the red beneath them.
''' </summary>
Public Class DesktopTests

    <Fact>
    Public Sub DrawsOnTheScreenAndReadsItBack()
        Using desk As New Gdi32.DesktopGraphics
            desk.Graphics.FillRectangle(Brushes.Red, 600, 500, 20, 20)
            Assert.Equal(Color.Red.ToArgb, desk.GetPixel(610, 510).ToArgb)
            Dim shot As Bitmap = desk.GetDesktopImage(New Rectangle(600, 500, 20, 20))
            Assert.Equal(Color.Red.ToArgb, shot.GetPixel(10, 10).ToArgb)

            ' Each buffered write keeps what it covered, so after Unbuffer both pixels read red
            ' again.
            desk.BufferedSetPixel(610, 510, Color.Blue)
            desk.BufferedSetPixel(611, 510, Color.Blue)
            Assert.Equal(Color.Blue.ToArgb, desk.GetPixel(611, 510).ToArgb)
            desk.Unbuffer()
            Assert.Equal(Color.Red.ToArgb, desk.GetPixel(610, 510).ToArgb)
            Assert.Equal(Color.Red.ToArgb, desk.GetPixel(611, 510).ToArgb)
            desk.Refresh()
        End Using
    End Sub

End Class
