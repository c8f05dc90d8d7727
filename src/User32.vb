''' <summary>
''' Wraps user32 calls. GetWindowRect fills a native RECT through the nested import class and turns
''' it into a Drawing.Rectangle. The other imports expose the desktop window, device contexts,
''' repainting, window printing, messaging and hotkey registration as they are. Callers of the raw
''' imports manage the returned handles and results themselves.
''' </summary>
Public Class User32

    ''' <summary>
    ''' Retrieves the screen rectangle of the specified window.
    ''' </summary>
    ''' <param name="Handle">Handle to the window.</param>
    ''' <returns>The window's bounds in screen coordinates.</returns>
    Public Shared Function GetWindowRect(ByVal Handle As IntPtr) As Drawing.Rectangle
        Dim rect As New Structures.RECT
        UnsafeNativeMethods.GetWindowRect(Handle, rect)
        ' FromLTRB turns edges into width and height: left 20, top 20, right 320, bottom 250 gives
        ' a 300 by 230 rectangle at 20,20.
        Return Drawing.Rectangle.FromLTRB(rect.left, rect.top, rect.right, rect.bottom)
    End Function

    Public Class UnsafeNativeMethods

        <DllImport("user32.dll")> _
        Public Shared Function GetDesktopWindow() As IntPtr
        End Function

        ''' <summary>
        ''' A DC obtained from GetDC is handed back with ReleaseDC, using the same window handle.
        ''' </summary>
        <DllImport("user32.dll")> _
        Public Shared Function GetDC(ByVal hwnd As IntPtr) As IntPtr
        End Function

        <DllImport("user32.dll")> _
        Public Shared Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer
        End Function

        <DllImport("user32.dll")> _
        Public Shared Function GetWindowRect(ByVal hwnd As IntPtr, ByRef lpRect As Structures.RECT) As Boolean
        End Function

        <DllImport("user32.dll")> _
        Public Shared Function InvalidateRect(ByVal hwnd As IntPtr, ByVal lpRect As IntPtr, ByVal bErase As Boolean) As Boolean
        End Function

        <DllImport("user32.dll")> _
        Public Shared Function PrintWindow(ByVal hwnd As IntPtr, ByVal hdcBlt As IntPtr, ByVal nFlags As Integer) As Boolean
        End Function

        <DllImport("user32.dll")> _
        Public Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As Integer) As Integer
        End Function

        ''' <summary>
        ''' EntryPoint is needed because the managed names spell Hotkey differently from the
        ''' exported RegisterHotKey and UnregisterHotKey.
        ''' </summary>
        <DllImport("user32.dll", EntryPoint:="RegisterHotKey")> _
        Public Shared Function RegisterHotkey(ByVal hwnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean
        End Function

        <DllImport("user32.dll", EntryPoint:="UnregisterHotKey")> _
        Public Shared Function UnregisterHotkey(ByVal hwnd As Integer, ByVal id As Integer) As Boolean
        End Function

    End Class
End Class
