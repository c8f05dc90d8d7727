''' <summary>
''' Sequential layout keeps the fields in their declared order for native calls. RECT holds edges,
''' not a size; User32 converts it with FromLTRB.
''' </summary>
Public Class Structures

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SIZE
        Public cx As Integer
        Public cy As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

End Class
