''' <summary>
''' Measures text through each pairing of Graphics or HDC with Font or HFONT, fits text to a width
''' with an ellipsis, and draws coloured text plain, clipped, centred and right-aligned. Columns
''' then finds where each colour landed. A last check draws on a shown form and finds the red in a
''' window capture.
''' </summary>
Public Class TextTests

    ''' <summary>
    ''' A pixel unit keeps text sizes independent of screen DPI.
    ''' </summary>
    Private Shared ReadOnly TextFont As New Font("DejaVu Sans", 14, FontStyle.Bold, GraphicsUnit.Pixel)

    ''' <summary>The left and right columns of the pixels of that colour, or Nothing.</summary>
    Private Shared Function Columns(ByVal bmp As Bitmap, ByVal col As Color) As Point?
        ' X keeps the first column that has the colour and Y moves to each later one: matches in
        ' columns 12, 13 and 40 give (12, 40). Exit For leaves only the row loop.
        Dim found As Point? = Nothing
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                If bmp.GetPixel(x, y).ToArgb = col.ToArgb Then
                    found = New Point(If(found.HasValue, found.Value.X, x), x)
                    Exit For
                End If
            Next
        Next
        Return found
    End Function

    <Fact>
    Public Sub MeasuresAndFitsText()
        ' The 10-by-10 bitmap only supplies a device to measure on.
        Using bmp As New Bitmap(10, 10), gfx As Graphics = Graphics.FromImage(bmp), big As New Font("DejaVu Sans", 28, FontStyle.Bold, GraphicsUnit.Pixel)
            Dim hello As Size = Gdi32.MeasureString(gfx, TextFont, "Hello")
            Assert.True(hello.Width > 0 AndAlso hello.Height > 0)
            Assert.True(Gdi32.MeasureString(gfx, TextFont, "Hello world").Width > hello.Width)
            Assert.True(Gdi32.MeasureString(gfx, big, "Hello").Height > hello.Height)
            Dim hfont As IntPtr = TextFont.ToHfont
            ' The Font and its HFONT must measure the same.
            Assert.Equal(hello, Gdi32.MeasureString(gfx, hfont, "Hello"))

            ' The Graphics-based measuring is done first, because a Graphics cannot be used while
            ' its HDC is held.
            Dim hdc As IntPtr = gfx.GetHdc
            Assert.Equal(hello, Gdi32.MeasureString(hdc, TextFont, "Hello"))
            Assert.Equal(hello, Gdi32.MeasureString(hdc, hfont, "Hello"))
            Assert.Equal("Hello", Gdi32.FixStringWidth("Hello", hdc, hfont, 100).Text)
            ' At 100 pixels the text is cut after "Hello w" or later, "..." is added, and the
            ' result still measures at most 100.
            Dim cut As Gdi32.FitStringArgs = Gdi32.FixStringWidth("Hello wonderful world", hdc, hfont, 100)
            Assert.StartsWith("Hello w", cut.Text)
            Assert.EndsWith("...", cut.Text)
            Assert.True(Gdi32.MeasureString(hdc, hfont, cut.Text).Width <= 100)
            ' Even when 5 pixels is narrower than any text, the result is the ellipsis alone.
            Assert.Equal("...", Gdi32.FixStringWidth("Hello wonderful world", hdc, hfont, 5).Text)
            gfx.ReleaseHdc(hdc)
        End Using
    End Sub

    <Fact>
    Public Sub DrawsTextInTheColourGiven()
        Using bmp As New Bitmap(300, 100), gfx As Graphics = Graphics.FromImage(bmp)
            Gdi32.DrawString(gfx, TextFont, Color.Red, "WWWW", 10, 5, 0)
            ' The clip rectangle spans columns 10 to 39, so the blue ends by column 39 although
            ' eight Ws run much wider.
            Gdi32.DrawString(gfx, TextFont, Color.Blue, "WWWWWWWW", 10, 30, Constants.ETOConsts.ETO_CLIPPED, New Rectangle(10, 30, 30, 20))
            Gdi32.DrawString(gfx, TextFont, Color.Lime, "WW", New Rectangle(0, 55, 300, 20), Constants.DrawTextFormatFlags.DT_CENTER)
            Gdi32.DrawString(gfx, TextFont, Color.Yellow, "WW", New Rectangle(0, 75, 300, 20), Constants.DrawTextFormatFlags.DT_RIGHT)
            ' Flush makes the drawing reach the bitmap before pixels are read.
            gfx.Flush()
            Dim red As Point? = Columns(bmp, Color.Red)
            ' Unclipped, four Ws run past column 40, which shows that the clip, not the text
            ' length, stops the blue.
            Assert.True(red.Value.X >= 10 AndAlso red.Value.Y > 40)
            Assert.InRange(Columns(bmp, Color.Blue).Value.Y, 10, 39)
            ' Two Ws centred across 300 pixels start between columns 120 and 150.
            Assert.InRange(Columns(bmp, Color.Lime).Value.X, 120, 150)
            ' Right alignment puts the yellow's last column between 280 and 299.
            Assert.InRange(Columns(bmp, Color.Yellow).Value.Y, 280, 299)
        End Using

        Using form As New Form With {.BackColor = Color.White, .StartPosition = FormStartPosition.Manual, .Location = New Point(20, 20)}
            form.Show()
            ' The pump, pause and second pump let the form show and paint first, so its own paint
            ' does not later cover the red text.
            Application.DoEvents()
            Threading.Thread.Sleep(300)
            Application.DoEvents()
            Using gfx As Graphics = form.CreateGraphics
                Gdi32.DrawString(gfx, TextFont, Color.Red, "WWWW", 10, 10, 0)
            End Using
            ' One more pump before capturing, so the drawn text is on the window when it is read.
            Application.DoEvents()
            Assert.True(Columns(Gdi32.WindowToImage(form), Color.Red).HasValue)
        End Using
    End Sub

End Class
