''' <summary>
''' Option values passed to Gdi32.DrawString (the tests pass ETO_CLIPPED with a clip rectangle) and
''' format flags combined with Or. DT_TOP and DT_LEFT are zero, so they are the defaults.
''' </summary>
Public Class Constants

    Public Enum ETOConsts As Integer
        ETO_OPAQUE = 2
        ETO_CLIPPED = 4
    End Enum

    <Flags()> _
    Public Enum DrawTextFormatFlags As Integer
        DT_TOP = 0
        DT_LEFT = 0
        DT_CENTER = 1
        DT_RIGHT = 2
        DT_VCENTER = 4
        DT_BOTTOM = 8
        DT_WORDBREAK = &H10
        DT_SINGLELINE = &H20
        DT_NOCLIP = &H100
        DT_CALCRECT = &H400
        DT_END_ELLIPSIS = &H8000
    End Enum

End Class
