''' <summary>
''' Sets a pixel through a bitmap's DC, reads the same colour back through that DC, and finds it in
''' the Bitmap once the DC is released.
''' </summary>
Public Class PixelTests

    <Fact>
    Public Sub SetPixelAndGetPixelOnABitmapsDC()
        Using bmp As New Bitmap(10, 10), gfx As Graphics = Graphics.FromImage(bmp)
            Dim hdc As IntPtr = gfx.GetHdc
            Gdi32.SetPixel(hdc, 3, 4, Color.FromArgb(200, 100, 50))
            Assert.Equal(Color.FromArgb(200, 100, 50), Gdi32.GetPixel(hdc, 3, 4))
            ' The Bitmap is read only after ReleaseHdc, when the DC's writes are expected to be in
            ' the image.
            gfx.ReleaseHdc(hdc)
            Assert.Equal(Color.FromArgb(200, 100, 50).ToArgb, bmp.GetPixel(3, 4).ToArgb)
        End Using
    End Sub

End Class
