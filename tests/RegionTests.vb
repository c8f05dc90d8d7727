''' <summary>
''' Fills and clips regions on a bitmap's DC and checks the region edges pixel by pixel. It also
''' checks SelectClipRgn's results, a memory DC's pixel round trip and that each handle deletes. The
''' second test adds a font file, fails on a missing one and removes it again.
''' </summary>
Public Class RegionTests

    <Fact>
    Public Sub FillsAndClipsRegionsOnADC()
        Using bmp As New Bitmap(50, 50), gfx As Graphics = Graphics.FromImage(bmp)
            gfx.Clear(Color.White)
            Dim hdc As IntPtr = gfx.GetHdc
            ' Rectangle(10,10,20,20) covers pixels 10 to 29, so 29,29 is blue while 30,30 and 9,9
            ' stay white.
            Dim square As IntPtr = Gdi32.CreateRectRgn(New Rectangle(10, 10, 20, 20))
            Dim blue As IntPtr = Gdi32.UnsafeNativeMethods.CreateSolidBrush(Gdi32.RGB(Color.Blue))
            Assert.True(Gdi32.UnsafeNativeMethods.FillRgn(hdc, square, blue))
            Assert.Equal(Color.Blue.ToArgb, Gdi32.GetPixel(hdc, 10, 10).ToArgb)
            Assert.Equal(Color.Blue.ToArgb, Gdi32.GetPixel(hdc, 29, 29).ToArgb)
            Assert.Equal(Color.White.ToArgb, Gdi32.GetPixel(hdc, 30, 30).ToArgb)
            Assert.Equal(Color.White.ToArgb, Gdi32.GetPixel(hdc, 9, 9).ToArgb)

            Dim left As IntPtr = Gdi32.CreateRectRgn(New Rectangle(0, 0, 5, 50))
            Dim all As IntPtr = Gdi32.CreateRectRgn(New Rectangle(0, 0, 50, 50))
            Dim red As IntPtr = Gdi32.UnsafeNativeMethods.CreateSolidBrush(Gdi32.RGB(Color.Red))
            ' Clipping to the five-column strip returns 2; filling the whole bitmap afterwards
            ' reaches only x 0 to 4.
            Assert.Equal(2, Gdi32.UnsafeNativeMethods.SelectClipRgn(hdc, left))
            Gdi32.UnsafeNativeMethods.FillRgn(hdc, all, red)
            Assert.Equal(Color.Red.ToArgb, Gdi32.GetPixel(hdc, 4, 40).ToArgb)
            Assert.Equal(Color.White.ToArgb, Gdi32.GetPixel(hdc, 5, 40).ToArgb)
            ' An empty clip region returns 1.
            Assert.Equal(1, Gdi32.UnsafeNativeMethods.SelectClipRgn(hdc, Gdi32.CreateRectRgn(Rectangle.Empty)))
            ' A zero handle removes the clip, so later drawing on hdc is not limited to the strip.
            Gdi32.UnsafeNativeMethods.SelectClipRgn(hdc, IntPtr.Zero)

            Dim memory As IntPtr = Gdi32.UnsafeNativeMethods.CreateCompatibleDC(hdc)
            Gdi32.SetPixel(memory, 0, 0, Color.Lime)
            Assert.Equal(Color.Lime.ToArgb, Gdi32.GetPixel(memory, 0, 0).ToArgb)
            For Each handle As IntPtr In {square, blue, left, all, red, memory}
                ' DeleteObject must return 1 for each handle created above.
                Assert.Equal(1, Gdi32.DeleteObject(handle))
            Next
            gfx.ReleaseHdc(hdc)
        End Using
    End Sub

    <Fact>
    Public Sub AddsAndRemovesAPrivateFont()
        Const path As String = "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"
        ' Adding an existing font file returns 1, and a missing file returns 0.
        Assert.Equal(1, Gdi32.UnsafeNativeMethods.AddFontResource(path))
        Assert.Equal(0, Gdi32.UnsafeNativeMethods.AddFontResource("/no/such/font.ttf"))
        Assert.NotEqual(0, Gdi32.UnsafeNativeMethods.RemoveFontResource(path))
    End Sub

End Class
