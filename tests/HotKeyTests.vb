''' <summary>
''' Forwards a form's messages to a HotKey and presses keys through an external key sender. It
''' checks that a second registration of a held combination fails, that one press fires once, that
''' nothing fires after Disable, and that a property-built instance enables after Dispose. It also
''' checks the names ToString produces.
''' </summary>
Public Class HotKeyTests

    Private Class HotKeyForm
        Inherits Form
        Public HotKey As HotKey
        Protected Overrides Sub WndProc(ByRef m As Message)
            If HotKey IsNot Nothing Then HotKey.WndProc(m)
            MyBase.WndProc(m)
        End Sub
    End Class

    ''' <summary>
    ''' Waits for the key sender to exit, then pumps messages in 10 ms steps until done holds or
    ''' three seconds pass. Returning done() once more counts a press that lands at the last moment.
    ''' </summary>
    Private Shared Function PressAndWait(ByVal keys As String, ByVal done As Func(Of Boolean)) As Boolean
        Diagnostics.Process.Start("xdotool", "key " & keys).WaitForExit()
        Dim until As Date = Now.AddSeconds(3)
        While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return done()
    End Function

    <Fact>
    Public Sub PressedFiresUntilDisabled()
        Using form As New HotKeyForm
            form.Show()
            Dim presses As Integer
            form.HotKey = New HotKey(form, 1, Keys.H, Keys.Control Or Keys.Alt)
            AddHandler form.HotKey.Pressed, Sub() presses += 1
            Assert.True(form.HotKey.Enable())
            ' The same combination under id 2 cannot be registered while id 1 holds it.
            Using twin As New HotKey(form, 2, Keys.H, Keys.Control Or Keys.Alt)
                Assert.False(twin.Enable())
            End Using

            Assert.True(PressAndWait("ctrl+alt+h", Function() presses = 1))
            form.HotKey.Disable()
            Assert.False(form.HotKey.IsEnabled)
            ' After Disable, no further press may raise the count within the three-second wait.
            Assert.False(PressAndWait("ctrl+alt+h", Function() presses > 1))
            form.HotKey.Dispose()

            ' Built with property setters instead of the constructor; Ctrl+J is free, so Enable
            ' succeeds.
            Using later As New HotKey With {.ParentForm = form, .HotKey = Keys.J, .Modifiers = Keys.Control}
                Assert.True(later.Enable())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ToStringNamesTheCombination()
        Assert.Equal("Control+Alt+H", New HotKey(Nothing, 1, Keys.H, Keys.Control Or Keys.Alt).ToString)
        ' ToString orders the names itself, Win before Shift and the key last, whatever order the
        ' flags were combined in.
        Assert.Equal("Win+Shift+F5", New HotKey(Nothing, 1, Keys.F5, Keys.Shift Or Keys.LWin).ToString)
    End Sub

End Class
