''' <summary>
''' A short example that uses the library on what it shows: a global hotkey, a fitted caption,
''' drive C and the Windows directory, and the form's and the screen's images saved as PNG files.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private Const Caption As String = "VellaZa.Suite.Win32 draws this caption, far longer than the form is wide, fitted with FixStringWidth"
    ''' <summary>
    ''' Id 1 with Ctrl+Alt+H; nothing is registered until Enable runs in OnLoad.
    ''' </summary>
    Private ReadOnly _hotKey As New HotKey(Me, 1, Keys.H, Keys.Control Or Keys.Alt)
    Private ReadOnly _status As New Label With {.Location = New Point(10, 110), .AutoSize = True}
    Private _presses As Integer

    Public Sub New()
        Text = "VellaZa.Suite.Win32 example"
        ClientSize = New Size(400, 200)
        BackColor = Color.White
        ' The MB figures are whole-MB integer divisions of byte counts, so 5,000,000,000 free
        ' bytes shows as 4,768 MB.
        Dim drive As Kernel32.FreeDiskSpace = Kernel32.GetFreeDiskSpace("C")
        Dim info As New Label With {.Location = New Point(10, 40), .AutoSize = True, .Text = String.Format(
            "Drive C ({0}): {1:N0} MB free of {2:N0} MB" & vbLf & "Windows directory: {3}",
            Kernel32.GetDriveName("C:\"), drive.UserSpaceFreeMB, drive.TotalUserSpaceMB, Kernel32.GetWindowsDirectory)}
        Dim save As New Button With {.Text = "Save images", .Location = New Point(10, 150), .AutoSize = True}
        AddHandler save.Click, AddressOf SaveImages
        AddHandler _hotKey.Pressed, Sub()
                                        _presses += 1
                                        _status.Text = String.Format("{0} pressed {1} time(s)", _hotKey, _presses)
                                    End Sub
        Controls.AddRange({info, _status, save})
        _status.Text = "Press " & _hotKey.ToString
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Enable returns False when the combination cannot be registered, for example when another
        ' registration already holds it. The status line then reports this in place of the prompt.
        If Not _hotKey.Enable() Then _status.Text = _hotKey.ToString & " is taken"
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The hotkey sees every message before the base form handles it. The Nothing check covers
        ' messages that arrive before the field initialiser has run.
        If _hotKey IsNot Nothing Then _hotKey.WndProc(m)
        MyBase.WndProc(m)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The HDC must be released before e.Graphics draws again, because a Graphics cannot be
        ' used while its HDC is out.
        Dim hdc As IntPtr = e.Graphics.GetHdc
        ' The width leaves 10 pixels on each side, matching the x of 10: a 400-pixel client gives
        ' 380.
        Dim fitted As String = Gdi32.FixStringWidth(Caption, hdc, Font.ToHfont, ClientSize.Width - 20).Text
        e.Graphics.ReleaseHdc(hdc)
        Gdi32.DrawString(e.Graphics, Font, Color.DarkBlue, fitted, 10, 10, 0)
    End Sub

    Private Sub SaveImages(ByVal sender As Object, ByVal e As EventArgs)
        Gdi32.WindowToImage(Me).Save("form.png", ImageFormat.Png)
        ' Using releases the desktop drawing resources even if capture or saving throws; both
        ' files are written to the working directory.
        Using desktop As New Gdi32.DesktopGraphics
            desktop.GetDesktopImage(Screen.PrimaryScreen.Bounds).Save("screen.png", ImageFormat.Png)
        End Using
        _status.Text = "Saved form.png and screen.png"
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        _hotKey.Dispose()
        MyBase.OnFormClosed(e)
    End Sub

    <STAThread>
    Public Shared Sub Main()
        Application.Run(New ExampleForm)
    End Sub

End Class
