Public Class frmWebBrowser
    Const cMyClass = "frmWebBrowser."

    ''' <summary>
    ''' When True, the first timer tick hides the form instead of restoring it.
    ''' </summary>
    Private m_EmailRequest As Boolean

    ''' <summary>
    ''' Applied on the first tick, so it must be set before the form is shown.
    ''' </summary>
    Private m_WinSize As Drawing.Size


    Public Property EmailRequest() As Boolean
        Get
            Return m_EmailRequest
        End Get
        Set(ByVal Value As Boolean)
            m_EmailRequest = Value
        End Set
    End Property


    Public Property WinSize() As Drawing.Size
        Get
            Return m_WinSize
        End Get
        Set(ByVal Value As Drawing.Size)
            m_WinSize = Value
        End Set
    End Property

    Private Sub frmWebBrowser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                ' The help file comes from UserSettings; any failure is logged instead of raised.
                Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmWebBrowser_KeyDown", ex, False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The timer starts enabled with a 1 ms interval while the form is minimized and borderless.
    ''' Disabling it first makes this a single run after the form appears. The run then either hides
    ''' the form or restores it as a sizable tool window at WinSize.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Timer1.Enabled = False
            If m_EmailRequest Then
                Me.Hide()
                Exit Sub
            End If
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
            Me.WindowState = Windows.Forms.FormWindowState.Normal
            Me.AxWebBrowser1.Visible = True
            Me.Size = m_WinSize

        Catch ex As Exception
            LogError(cMyClass & "Timer1_Tick", ex, False)
        End Try
    End Sub
End Class
