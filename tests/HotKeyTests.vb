Imports System.Windows.Forms
Imports Xunit

Public Class HotKeyTests

    <Fact>
    Public Sub ToStringNamesTheCombination()
        Assert.Equal("Control+Alt+H", New HotKey(Nothing, 1, Keys.H, Keys.Control Or Keys.Alt).ToString)
        Assert.Equal("Win+Shift+F5", New HotKey(Nothing, 1, Keys.F5, Keys.Shift Or Keys.LWin).ToString)
    End Sub

End Class
