Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class Gdi32

    Public Class FitStringArgs
        Public Text As String = ""
        Public OrigTextSize As Drawing.Size
        Public ClippedTextSize As Drawing.Size
        Public EllipsisSize As Drawing.Size
    End Class
    Public Class DesktopGraphics
        Implements IDisposable

        Private _DeskGraphics As Drawing.Graphics
        Private _OriginalHDC As IntPtr
        Private _OriginalHWND As IntPtr

        Private Class Pixel
            Public X As Integer
            Public Y As Integer
            Public Col As Drawing.Color
        End Class
        Private _Buffer As New Stack

        Private Const SRCCOPY As Integer = &HCC0020
        <DllImport("gdi32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
        Private Shared Function BitBlt( _
            ByVal hDCDest As IntPtr, _
            ByVal XDest As Integer, _
            ByVal YDest As Integer, _
            ByVal nWidth As Integer, _
            ByVal nHeight As Integer, _
            ByVal hDCSrc As IntPtr, _
            ByVal XSrc As Integer, _
            ByVal YSrc As Integer, _
            ByVal dwRop As Integer) _
            As Integer
        End Function

        Public Sub New()
            _OriginalHWND = User32.UnsafeNativeMethods.GetDesktopWindow
            _OriginalHDC = User32.UnsafeNativeMethods.GetDC(IntPtr.Zero)
            _DeskGraphics = Drawing.Graphics.FromHdc(_OriginalHDC)
        End Sub
        Public Function GetWindowImage(Handle As IntPtr) As Drawing.Image
            Dim Rect As Drawing.Rectangle = User32.GetWindowRect(Handle)
            Dim Bmp As New Drawing.Bitmap(Rect.Width, Rect.Height)
            Dim Grafikk As Drawing.Graphics = Drawing.Graphics.FromImage(Bmp)
            Dim GrafikkHDC = Grafikk.GetHdc
            BitBlt(GrafikkHDC, 0, 0, Rect.Width, Rect.Height, _OriginalHDC, Rect.X, Rect.Y, SRCCOPY)
            Grafikk.ReleaseHdc(GrafikkHDC)
            Grafikk.Dispose()
            Return Bmp

        End Function
        Public Function GetDesktopImage(Rectangle As Drawing.Rectangle) As Drawing.Image
            Dim Bmp As New Drawing.Bitmap(Rectangle.Width, Rectangle.Height)
            Dim Grafikk As Drawing.Graphics = Drawing.Graphics.FromImage(Bmp)
            Dim GrafikkHDC = Grafikk.GetHdc
            BitBlt(GrafikkHDC, 0, 0, Rectangle.Width, Rectangle.Height, _OriginalHDC, Rectangle.X, Rectangle.Y, SRCCOPY)
            Grafikk.ReleaseHdc(GrafikkHDC)
            Grafikk.Dispose()
            Return Bmp

        End Function

        Public Sub SetPixel(x As Integer, y As Integer, col As Drawing.Color)
            UnsafeNativeMethods.SetPixel(_OriginalHDC, x, y, Gdi32.RGB(col))
        End Sub

        Public Function GetPixel(x As Integer, y As Integer) As Drawing.Color
            Return Gdi32.ToColor(UnsafeNativeMethods.GetPixel(_OriginalHDC, x, y))
        End Function

        Public Sub BufferedSetPixel(x As Integer, y As Integer, col As Drawing.Color)
            Dim pix As New Pixel
            pix.Col = GetPixel(x, y)
            pix.X = x : pix.Y = y
            _Buffer.Push(pix)
            SetPixel(x, y, col)
        End Sub

        Public Sub FlushBuffer()
            _Buffer = New Stack
        End Sub

        Public Sub Unbuffer()
            While _Buffer.Count > 0
                Dim pix As Pixel = DirectCast(_Buffer.Pop, Pixel)
                SetPixel(pix.X, pix.Y, pix.Col)
            End While
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            _DeskGraphics.Dispose()
            User32.UnsafeNativeMethods.ReleaseDC(IntPtr.Zero, _OriginalHDC)

        End Sub

        Public Sub Refresh()
            User32.UnsafeNativeMethods.InvalidateRect(IntPtr.Zero, 0, 0)
        End Sub

        Public ReadOnly Property Graphics As Drawing.Graphics
            Get
                Return _DeskGraphics

            End Get
        End Property
    End Class

    ''' <summary>
    ''' Measures the extended characteristics of the specified string and fits it to the specified width, adding ellipsis if necessary.
    ''' </summary>
    ''' <param name="Text"></param>
    ''' <param name="HDC"></param>
    ''' <param name="HFONT"></param>
    ''' <param name="Width"></param>
    ''' <param name="Ellipsis"></param>
    ''' <returns></returns>
    Public Shared Function FixStringWidth _
      (ByVal Text As String, ByVal HDC As IntPtr, ByVal HFONT As IntPtr, ByVal Width As Integer, Optional ByVal Ellipsis As String = "...") _
      As Gdi32.FitStringArgs

        Dim FitString As New FitStringArgs

        FitString.EllipsisSize = MeasureString(HDC, HFONT, Ellipsis)
        Dim TextSize As Size = MeasureString(HDC, HFONT, Text)

        FitString.OrigTextSize = TextSize

        If TextSize.Width > Width Then

            If Width <= FitString.EllipsisSize.Width Then
                Text = Ellipsis
            Else
                While TextSize.Width + FitString.EllipsisSize.Width > Width
                    If Text.Length = 0 Then
                        Text = Ellipsis
                        Exit While
                    Else
                        Text = Text.Substring(0, Text.Length - 1)
                    End If

                    TextSize = MeasureString(HDC, HFONT, Text)

                End While
                If Text.Length = 0 Then TextSize = FitString.OrigTextSize
                Text &= Ellipsis
            End If

        End If

        FitString.Text = Text
        FitString.ClippedTextSize = TextSize

        Return FitString
    End Function


    ''' <summary>
    ''' Creates a rectangular region.
    ''' </summary>
    ''' <param name="Rect"></param>
    ''' <returns></returns>
    Public Shared Function CreateRectRgn(ByVal Rect As Rectangle) As IntPtr
        Return UnsafeNativeMethods.CreateRectRgn(Rect.Left, Rect.Top, Rect.Right, Rect.Bottom)
    End Function

    ''' <summary>
    ''' Sets the color of the specified pixel to the specified color.
    ''' </summary>
    ''' <param name="hdc"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetPixel(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal col As Color)
        UnsafeNativeMethods.SetPixel(hdc, x, y, RGB(col))
    End Sub

    ''' <summary>
    ''' Retrieves the red, green, blue (RGB) color value of the pixel at the given coordinates.
    ''' </summary>
    ''' <param name="hdc"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPixel(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Color
        Return ToColor(UnsafeNativeMethods.GetPixel(hdc, x, y))
    End Function

    ''' <summary>
    ''' Generates a COLORREF from the given RGB values.
    ''' </summary>
    ''' <param name="r"></param>
    ''' <param name="g"></param>
    ''' <param name="b"></param>
    ''' <returns></returns>
    Public Overloads Shared Function RGB(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As Integer
        Dim newColor As Byte() = New Byte(3) {}
        newColor(0) = CByte(r)
        newColor(1) = CByte(g)
        newColor(2) = CByte(b)
        newColor(3) = 0
        Return BitConverter.ToInt32(newColor, 0)
    End Function

    ''' <summary>
    ''' Generates a COLORREF from the given color.
    ''' </summary>
    ''' <param name="col"></param>
    ''' <returns></returns>
    Public Overloads Shared Function RGB(ByVal col As Color) As Integer
        Dim newColor As Byte() = New Byte(3) {}
        newColor(0) = col.R
        newColor(1) = col.G
        newColor(2) = col.B
        newColor(3) = 0
        Return BitConverter.ToInt32(newColor, 0)
    End Function

    ''' <summary>
    ''' Translates a COLORREF into a color.
    ''' </summary>
    ''' <param name="COLORREF"></param>
    ''' <returns></returns>
    Public Shared Function ToColor(ByVal COLORREF As Integer) As Color
        Dim b As Byte() = BitConverter.GetBytes(COLORREF)
        Return Color.FromArgb(b(0), b(1), b(2))
    End Function

    ''' <summary>
    ''' Gets a Bitmap from the specified control thru BlitBlt without capturing those aero effects
    ''' </summary>
    ''' <param name="ctl"></param>
    ''' <param name="ClientOnly"></param>
    ''' <returns></returns>
    Public Shared Function WindowToImageXP(ctl As Control, Optional ClientOnly As Boolean = False) As Image

        Dim TargetBmp As New Bitmap(ctl.Width, ctl.Height)
        Dim TargetGraphics As Graphics = Graphics.FromImage(TargetBmp)
        Dim hdc As IntPtr = TargetGraphics.GetHdc
        Dim Flags As Integer
        If ClientOnly Then
            Flags = 1
        End If
        User32.UnsafeNativeMethods.PrintWindow(ctl.Handle, hdc, Flags)
        TargetGraphics.ReleaseHdc(hdc)
        TargetGraphics.Dispose()
        Return TargetBmp
    End Function

    ''' <summary>
    ''' Gets a Bitmap from the specified control thru this neat API
    ''' </summary>
    ''' <param name="ctl">Control to capture</param>
    ''' <param name="Flags">Flags, read thru the MSDN for further details.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function WindowToImage(ctl As Control, Optional Flags As Integer = 4) As Image  '4 = PRF_CLIENT

        Dim TargetBmp As New Bitmap(ctl.Width, ctl.Height)
        Dim TargetGraphics As Graphics = Graphics.FromImage(TargetBmp)
        Dim hdc As IntPtr = TargetGraphics.GetHdc
        User32.UnsafeNativeMethods.SendMessage(ctl.Handle, &H317, hdc, Flags)
        TargetGraphics.ReleaseHdc(hdc)
        TargetGraphics.Dispose()
        Return TargetBmp

    End Function

    ''' <summary>
    ''' Sets the current text color to the specified color value.
    ''' </summary>
    ''' <param name="hdc">Handle to a device context.</param>
    ''' <param name="color">Value to set the text color to.</param>
    ''' <returns></returns>
    Public Shared Function SetTextColor(ByVal hdc As IntPtr, ByVal color As System.Drawing.Color) As Integer
        Return UnsafeNativeMethods.SetTextColor(hdc, RGB(color.R, color.G, color.B))
    End Function

    Public Shared Function GetTextExtent(ByVal hdc As IntPtr, ByVal str As String) _
      As Size

        Dim extent As New Structures.SIZE

        ' Compute extent of string
        UnsafeNativeMethods.GetTextExtentPoint32(hdc, str, str.Length, extent)

        Return New Size(extent.cx, extent.cy)

    End Function
    Public Shared Function DeleteObject(ByVal hgdiobj As IntPtr) As Integer

        Return UnsafeNativeMethods.DeleteObject(hgdiobj)

    End Function
    Public Shared Function ExtTextOut(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal options As Constants.ETOConsts, ByVal clip As Rectangle, ByVal str As String) As Integer

        Dim clipping As New Structures.RECT
        clipping.top = clip.Top
        clipping.left = clip.Left
        clipping.bottom = clip.Bottom
        clipping.right = clip.Right

        Return UnsafeNativeMethods.ExtTextOut(hdc, x, y, options, clipping, str, str.Length, IntPtr.Zero)

    End Function

    ''' <summary>
    ''' Retrieves the height and width of the specified string.
    ''' </summary>
    ''' <param name="fon"></param>
    ''' <param name="str">String to measure.</param>
    ''' <returns>A Size that represents the dimensions of the string.</returns>
    Public Shared Function MeasureString(ByVal gfx As Graphics, ByVal fon As Font, ByVal str As String) _
      As Size

        Dim gfx_hdc As IntPtr = gfx.GetHdc()
        Dim hfont As IntPtr = fon.ToHfont()

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        Dim ret As Size = GetTextExtent(gfx_hdc, str)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        UnsafeNativeMethods.DeleteObject(hfont)
        gfx.ReleaseHdc(gfx_hdc)

        Return ret

    End Function
    ''' <summary>
    ''' Retrieves the height and width of the specified string.
    ''' </summary>
    ''' <param name="fon"></param>
    ''' <param name="str">String to measure.</param>
    ''' <returns>A Size that represents the dimensions of the string.</returns>
    Public Shared Function MeasureString(ByVal gfx_hdc As IntPtr, ByVal fon As Font, ByVal str As String) _
      As Size


        Dim hfont As IntPtr = fon.ToHfont()

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        Dim ret As Size = GetTextExtent(gfx_hdc, str)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        UnsafeNativeMethods.DeleteObject(hfont)

        Return ret

    End Function
    ''' <summary>
    ''' Retrieves the height and width of the specified string.
    ''' </summary>
    ''' <param name="hfont"></param>
    ''' <param name="str">String to measure.</param>
    ''' <returns>A Size that represents the dimensions of the string.</returns>
    Public Shared Function MeasureString(ByVal gfx_hdc As IntPtr, ByVal hfont As IntPtr, ByVal str As String) As Size


        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        Dim ret As Size = GetTextExtent(gfx_hdc, str)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)

        Return ret

    End Function

    ''' <summary>
    ''' Retrieves the height and width of the specified string.
    ''' </summary>
    ''' <param name="gfx"></param>
    ''' <param name="hfont"></param>
    ''' <param name="str">String to measure.</param>
    ''' <returns>A Size that represents the dimensions of the string.</returns>
    Public Shared Function MeasureString(ByVal gfx As Graphics, ByVal hfont As IntPtr, ByVal str As String) As Size

        Dim gfx_hdc As IntPtr = gfx.GetHdc

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        Dim ret As Size = GetTextExtent(gfx_hdc, str)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        gfx.ReleaseHdc(gfx_hdc)

        Return ret

    End Function

    Public Shared Sub DrawString(ByVal gfx As Graphics, ByVal fon As Font, ByVal color As Color, ByVal str As String, ByVal x As Integer, ByVal y As Integer, ByVal opts As Constants.ETOConsts, ByVal clipping As Rectangle)
        Dim gfx_hdc As IntPtr = gfx.GetHdc
        Dim hfont As IntPtr = fon.ToHfont()

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim origColor As Integer = SetTextColor(gfx_hdc, color)
        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        ExtTextOut(gfx_hdc, x, y, opts, clipping, str)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        UnsafeNativeMethods.SetTextColor(gfx_hdc, origColor)
        UnsafeNativeMethods.DeleteObject(hfont)
        gfx.ReleaseHdc(gfx_hdc)

    End Sub
    Public Shared Sub DrawString(ByVal gfx As Graphics, ByVal fon As Font, ByVal color As Color, ByVal str As String, ByVal x As Integer, ByVal y As Integer, ByVal opts As Constants.ETOConsts)
        Dim gfx_hdc As IntPtr = gfx.GetHdc
        Dim hfont As IntPtr = fon.ToHfont()

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim origColor As Integer = SetTextColor(gfx_hdc, color)
        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        UnsafeNativeMethods.ExtTextOut(gfx_hdc, x, y, opts, Nothing, str, str.Length, Nothing)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        UnsafeNativeMethods.SetTextColor(gfx_hdc, origColor)
        UnsafeNativeMethods.DeleteObject(hfont)
        gfx.ReleaseHdc(gfx_hdc)

    End Sub

    ''' <summary>
    ''' Draws a string using the specified parameters.
    ''' </summary>
    ''' <param name="gfx_hdc">Handle to a device Context</param>
    ''' <param name="hfont">Handle to a Font</param>
    ''' <param name="color">Drawing color</param>
    ''' <param name="str">String to draw</param>
    ''' <param name="clippingrect">Area to draw the string to</param>
    ''' <param name="flags">Option how the string will be formatted within the clipping area</param>
    ''' <remarks></remarks>
    Public Shared Sub DrawString(ByVal gfx_hdc As IntPtr, ByVal hfont As IntPtr, ByVal color As Color, ByVal str As String, ByVal clippingrect As Rectangle, ByVal flags As Constants.DrawTextFormatFlags)

        Dim rect As New Structures.RECT
        rect.bottom = clippingrect.Bottom
        rect.left = clippingrect.Left
        rect.right = clippingrect.Right
        rect.top = clippingrect.Top

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim origColor As Integer = SetTextColor(gfx_hdc, color)
        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        UnsafeNativeMethods.DrawText(gfx_hdc, str, str.Length, rect, flags)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        UnsafeNativeMethods.SetTextColor(gfx_hdc, origColor)

    End Sub
    ''' <summary>
    ''' Draws a string using the specified parameters.
    ''' </summary>
    ''' <param name="font">HFONT Handle to a Font</param>
    ''' <param name="graphics">System.Drawing.Graphics Handle to a Graphic Context</param>
    ''' <param name="color">Drawing color</param>
    ''' <param name="str">String to draw</param>
    ''' <param name="clippingrect">Area to draw the string to</param>
    ''' <param name="flags">Option how the string will be formatted within the clipping area</param>
    ''' <remarks></remarks>
    Public Shared Sub DrawString(ByVal Graphics As System.Drawing.Graphics, ByVal Font As System.Drawing.Font, ByVal color As Color, ByVal str As String, ByVal clippingrect As Rectangle, ByVal flags As Constants.DrawTextFormatFlags)

        Dim gfx_hdc As IntPtr = Graphics.GetHdc
        Dim hfont As IntPtr = Font.ToHfont()
        DrawString(gfx_hdc, hfont, color, str, clippingrect, flags)

        UnsafeNativeMethods.DeleteObject(hfont)
        Graphics.ReleaseHdc(gfx_hdc)

    End Sub

    ''' <summary>
    ''' Draws a string using the specified parameters.
    ''' </summary>
    ''' <param name="gfx_hdc">Handle to a device Context</param>
    ''' <param name="hfont">Handle to a Font</param>
    ''' <param name="color">Drawing color</param>
    ''' <param name="str">String to draw</param>
    ''' <param name="x">Horizontal Coordinate</param>
    ''' <param name="y">Vertical Coordinate</param>
    ''' <param name="opts">Text alignment and options</param>
    ''' <remarks></remarks>
    Public Shared Sub DrawString(ByVal gfx_hdc As IntPtr, ByVal hfont As IntPtr, ByVal color As Integer, ByVal str As String, ByVal x As Integer, ByVal y As Integer, ByVal opts As Constants.ETOConsts)

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim origColor As Integer = UnsafeNativeMethods.SetTextColor(gfx_hdc, color)
        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        UnsafeNativeMethods.ExtTextOut(gfx_hdc, x, y, opts, Nothing, str, str.Length, Nothing)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        UnsafeNativeMethods.SetTextColor(gfx_hdc, origColor)

    End Sub

    ''' <summary>
    ''' Draws a string using the specified parameters.
    ''' </summary>
    ''' <param name="gfx_hdc">Handle to a device Context</param>
    ''' <param name="hfont">Handle to a Font</param>
    ''' <param name="color">Drawing color</param>
    ''' <param name="str">String to draw</param>
    ''' <param name="x">Horizontal Coordinate</param>
    ''' <param name="y">Vertical Coordinate</param>
    ''' <param name="opts">Text alignment and options</param>
    ''' <remarks></remarks>
    Public Shared Sub DrawString(ByVal gfx_hdc As IntPtr, ByVal hfont As IntPtr, ByVal color As Drawing.Color, ByVal str As String, ByVal x As Integer, ByVal y As Integer, ByVal opts As Constants.ETOConsts)

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim origColor As Integer = SetTextColor(gfx_hdc, color)
        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        UnsafeNativeMethods.ExtTextOut(gfx_hdc, x, y, opts, Nothing, str, str.Length, Nothing)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        UnsafeNativeMethods.SetTextColor(gfx_hdc, origColor)

    End Sub

    Public Shared Sub DrawString(ByVal gfx_hdc As IntPtr, ByVal hfont As IntPtr, ByVal color As System.Drawing.Color, ByVal str As String, ByVal x As Integer, ByVal y As Integer, ByVal opts As Constants.ETOConsts, ByVal clipping As Rectangle)

        UnsafeNativeMethods.SetBkMode(gfx_hdc, 1)

        Dim origColor As Integer = SetTextColor(gfx_hdc, color)
        Dim preHFONT As IntPtr = UnsafeNativeMethods.SelectObject(gfx_hdc, hfont)

        ExtTextOut(gfx_hdc, x, y, opts, clipping, str)

        UnsafeNativeMethods.SelectObject(gfx_hdc, preHFONT)
        UnsafeNativeMethods.SetTextColor(gfx_hdc, origColor)

    End Sub

    Public Class UnsafeNativeMethods

        <DllImport("gdi32.dll")> _
        Public Shared Function SetBkMode(ByVal hdc As IntPtr, _
          ByVal mode As Integer) As Integer
        End Function

        <DllImport("gdi32.dll")> _
        Public Shared Function SelectObject(ByVal hdc As IntPtr, _
          ByVal hgdiObj As IntPtr) As IntPtr
        End Function

        <DllImport("gdi32.dll")> _
        Public Shared Function SetTextColor(ByVal hdc As IntPtr, _
          ByVal color As Integer) As Integer
        End Function

        <DllImport("gdi32.dll")> _
        Public Shared Function GetTextExtentPoint32(ByVal hdc As IntPtr, _
          ByVal str As String, ByVal len As Integer, _
          ByRef siz As Structures.SIZE) As Integer
        End Function

        <DllImport("gdi32.dll")> _
        Public Shared Function ExtTextOut(ByVal hdc As IntPtr, _
          ByVal x As Integer, ByVal y As Integer, _
          ByVal options As Integer, ByRef clip As Structures.RECT, _
          ByVal str As String, ByVal len As Integer, _
          ByVal spacings As IntPtr) As Integer
        End Function

        <DllImport("user32.dll")> _
        Public Shared Function DrawText(ByVal hDC As IntPtr, ByVal lpString As String, ByVal nCount As Integer, ByRef lpRect As Structures.RECT, ByVal uFormat As Constants.DrawTextFormatFlags) As Integer
        End Function

        <DllImport("gdi32.dll")> _
        Public Shared Function DeleteObject(ByVal hgdiobj As IntPtr) As Integer
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function AddFontResource(ByVal lpszFilename As String) As Integer
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function RemoveFontResource(ByVal lpszFilename As String) As Integer
        End Function

        <DllImport("gdi32.dll")> _
        Public Shared Function CreateCompatibleDC(ByVal hwnd As IntPtr) As IntPtr
        End Function


        <DllImport("gdi32.dll")> _
        Public Shared Function SetPixel(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal col As Integer) As Integer
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function GetPixel(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
        End Function


        <DllImport("gdi32.dll")> _
        Public Shared Function CreateSolidBrush(ByVal crColor As Integer) As IntPtr
        End Function
        <DllImport("gdi32.dll")> _
        Public Shared Function FillRgn(ByVal hdc As IntPtr, ByVal hrgn As IntPtr, ByVal hbr As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' Creates a rectangular region.
        ''' </summary>
        ''' <param name="nLeftRect">Specifies the x-coordinate of the upper-left corner of the rectangle in logical units.</param>
        ''' <param name="nTopRect">Specifies the y-coordinate of the upper-left corner of the rectangle in logical units.</param>
        ''' <param name="nRightRect">Specifies the x-coordinate of the lower-right corner of the rectangle in logical units.</param>
        ''' <param name="nBottomRect">Specifies the y-coordinate of the lower-right corner of the rectangle in logical units.</param>
        ''' <returns>If the function succeeds, the return value is the handle to the region. If the function fails, the return value is NULL.</returns>
        <DllImport("gdi32.dll")> _
        Public Shared Function CreateRectRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer) As IntPtr
        End Function

        ''' <summary>
        ''' The SelectClipRgn function selects a region as the current clipping region for the specified device context. Only a single clipping region can be selected.
        ''' </summary>
        ''' <param name="hdc">A handle to the device context.</param>
        ''' <param name="hrgn">Handle to a region to be selected. This handle must be created by using one of the region functions. The region is assumed to be in device units. If this parameter is NULL, the clipping region is set to the default.</param>
        ''' <returns>The function returns one of the following values:
        '''COMPLEXREGION     - Region is complex.
        '''ERROR            - An error occurred. The previous clipping region is unaffected.
        '''NULLREGION       - Region is empty.
        '''SIMPLEREGION     - Region is a single rectangle.
        ''' </returns>
        ''' <remarks>The SelectClipRgn function selects the clipping area in the device context identified by the hdc parameter. A device context is assigned a clipping area when it is created. The default clipping area encloses the entire device.
        '''The clipping region defined by the SelectClipRgn function is a copy of the selected region. The region can be deleted or used for other purposes.
        '''An application can determine the clipping region by calling gdi32::GetClipRgn.</remarks>
        <DllImport("gdi32.dll")> _
        Public Shared Function SelectClipRgn(ByVal hdc As IntPtr, ByVal hrgn As IntPtr) As Integer
        End Function

    End Class
End Class
