' Registers a system-wide hotkey against a form's window handle and raises Pressed when that form
' forwards the matching hotkey message. The caller sets the key and modifiers, either through a
' constructor or through the arguments to Enable. Enable turns the modifiers into a native flag
' mask and registers the hotkey. The owning form must pass its messages to WndProc for Pressed to
' fire. Disable, and Dispose through it, unregisters the hotkey.
Imports System.Windows.Forms

Public Class HotKey
    Implements IDisposable
    Public Event Pressed()

    Private _parentForm As Form
    Private _hotKeyId As Integer
    Public Property ParentForm() As Form
        Get
            Return _parentForm
        End Get
        Set(ByVal value As Form)
            _parentForm = value
        End Set
    End Property
    Public ReadOnly Property HotKeyId() As Integer
        Get
            Return _hotKeyId
        End Get
    End Property
    Public Overrides Function ToString() As String
        ' Comma-separated flag names become plus-joined, so Control and Shift with F1 gives
        ' "Control+Shift+F1".
        Return Modifiers.ToString.Replace("LWin", "Win").Replace("RWin", "Win").Replace(", ", "+") & "+" & HotKey.ToString
    End Function
    Private _HotKey As Keys
    Public Property HotKey() As Keys
        Get
            Return _HotKey
        End Get
        Set(ByVal value As Keys)
            _HotKey = value
        End Set
    End Property
    Private _Modifiers As Keys
    Public Property Modifiers() As Keys
        Get
            Return _Modifiers
        End Get
        Set(ByVal value As Keys)
            _Modifiers = value
        End Set
    End Property
    Private _IsEnabled As Boolean
    Public Property IsEnabled() As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsEnabled = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal parent As Form, ByVal hotKeyId As Integer)
        Me._parentForm = parent
        Me._hotKeyId = hotKeyId
    End Sub

    Public Sub New(ByVal parent As Form, ByVal hotKeyId As Integer, ByVal hotKey As Keys, ByVal modifiers As Keys)
        Me._parentForm = parent
        Me._hotKeyId = hotKeyId
        Me.HotKey = hotKey
        Me.Modifiers = modifiers
    End Sub

    Public Function Enable(ByVal hotKey As Keys, ByVal modifiers As Keys) As Boolean
        ' Any earlier registration is dropped first, so Enable can be called again to swap keys.
        Disable()

        ' Passing Keys.None keeps the stored value, which is how the parameterless Enable reuses
        ' the configured keys.
        If hotKey <> Keys.None Then
            Me.HotKey = hotKey
        End If
        If modifiers <> Keys.None Then
            Me.Modifiers = modifiers
        End If

        ' With no key set, nothing is registered and the current IsEnabled is returned.
        If Me.HotKey <> Keys.None Then
            Dim m As Integer

            ' A test of the form "Modifiers = (Modifiers Or X)" holds only when every bit of X is
            ' already set. For example, Control plus Shift gives m = 2 Or 4 = 6.
            If Me.Modifiers = (Me.Modifiers Or Keys.Control) Then
                m = m Or 2
            End If
            If Me.Modifiers = (Me.Modifiers Or Keys.Alt) Then
                m = m Or 1
            End If
            If Me.Modifiers = (Me.Modifiers Or Keys.Shift) Then
                m = m Or 4
            End If
            If Me.Modifiers = (Me.Modifiers Or Keys.LWin) OrElse Me.Modifiers = (Me.Modifiers Or Keys.RWin) Then
                m = m Or 8
            End If

            IsEnabled = Win32.User32.UnsafeNativeMethods.RegisterHotkey(_parentForm.Handle, _hotKeyId, m, Me.HotKey)
        End If

        Return IsEnabled
    End Function

    Public Function Enable() As Boolean
        Return Enable(Keys.None, Keys.None)
    End Function


    Public Sub Disable()
        If IsEnabled Then
            ' IsEnabled is cleared only if unregistering succeeds.
            IsEnabled = Not Win32.User32.UnsafeNativeMethods.UnregisterHotkey(CInt(_parentForm.Handle), _hotKeyId)
        End If
    End Sub

    Public Sub WndProc(ByRef m As Message)
        ' The parent form's WndProc must call this, and only messages carrying this instance's id
        ' raise Pressed.
        If m.Msg = &H312 AndAlso m.WParam = CType(_hotKeyId, IntPtr) Then
            RaiseEvent Pressed()
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The hotkey is unregistered only on explicit disposal, not from a finalizer.
                Disable()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
