''' <summary>
''' Checks colour packing: 10,20,30 packs to &amp;H1E140A, with red in the low byte and blue in the
''' high one, and unpacks back to the same colour.
''' </summary>
Public Class ColorTests

    <Fact>
    Public Sub RgbAndToColorRoundTrip()
        Dim col As Color = Color.FromArgb(10, 20, 30)
        Assert.Equal(&H1E140A, Gdi32.RGB(col))
        Assert.Equal(Gdi32.RGB(col), Gdi32.RGB(10, 20, 30))
        Assert.Equal(col.ToArgb, Gdi32.ToColor(Gdi32.RGB(col)).ToArgb)
    End Sub

End Class
