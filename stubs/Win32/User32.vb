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
            Dim m As Message = Message.Create(hWnd, Msg, New IntPtr(wParam), New IntPtr(lParam))
            target.BeginInvoke(New MethodInvoker(Sub() m_WndProc.Invoke(target, New Object() {m})))
            Return True
        End Function
    End Class
End Namespace
