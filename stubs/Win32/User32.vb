' Stand-in for user32.dll's PostMessage (Windows DLLs are absent here): the message is queued to the
' window's own UI thread and handed to its WndProc there, as Windows does.
Imports System.Reflection
Imports System.Windows.Forms

Namespace Win32
    Public Class User32
        Private Shared ReadOnly m_WndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)

        ''' <summary>Returns False when hWnd is no window of this process, like PostMessage on a bad handle.</summary>
        Public Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Short, ByVal lParam As Integer) As Boolean
            Dim target As Control = Control.FromHandle(hWnd)
            If target Is Nothing OrElse target.IsDisposed Then Return False
            If Not TypeOf target.WindowTarget Is PostedMessagesOnly Then target.WindowTarget = New PostedMessagesOnly(target.WindowTarget)
            Dim m As Message = Message.Create(hWnd, Msg, New IntPtr(wParam), New IntPtr(lParam))
            target.BeginInvoke(New MethodInvoker(Sub() m_WndProc.Invoke(target, New Object() {m})))
            Return True
        End Function

        ''' <summary>
        ''' Windows sends no message of the WM_USER range to a window by itself, so a window that is
        ''' posted to gets only the program's own there. Mono sends its mouse-enter notice as
        ''' WM_USER + 1 (1025): it is kept from such a window.
        ''' </summary>
        Private Class PostedMessagesOnly
            Implements IWindowTarget
            Private Const WM_MOUSE_ENTER As Integer = &H401
            Private ReadOnly m_Inner As IWindowTarget

            Public Sub New(ByVal inner As IWindowTarget)
                m_Inner = inner
            End Sub

            Public Sub OnHandleChange(ByVal newHandle As IntPtr) Implements IWindowTarget.OnHandleChange
                m_Inner.OnHandleChange(newHandle)
            End Sub

            Public Sub OnMessage(ByRef m As Message) Implements IWindowTarget.OnMessage
                If m.Msg <> WM_MOUSE_ENTER Then m_Inner.OnMessage(m)
            End Sub
        End Class
    End Class
End Namespace
