Option Strict On
Imports System.ComponentModel
Imports UIShell = System.Windows.Forms
Imports System.Windows.Forms

Public Class SplashScreenBackgroundWorker
    Private WithEvents m_SplashScreenBW As BackgroundWorker
    ''' <summary>
    ''' Replaced by a new form when the splash screen starts, before the worker runs it, so
    ''' CloseSplashScreen always closes the form the worker shows.
    ''' </summary>
    Private m_frmSplashScreen As frmSplashScreen = New frmSplashScreen
    Private m_Running As Boolean

    Public Sub New()
        ' The form runs on the worker's thread while CloseSplashScreen is called from the caller's
        ' thread; switching off this process-wide check stops Windows Forms throwing on that
        ' cross-thread Close.
        Control.CheckForIllegalCrossThreadCalls = False
        m_Running = False
    End Sub

    ReadOnly Property Running() As Boolean
        Get
            Return (m_Running)
        End Get
    End Property

    Public Sub ShowSplashScreen()
        m_Running = True
        m_frmSplashScreen = New frmSplashScreen
        m_SplashScreenBW = New BackgroundWorker
        m_SplashScreenBW.RunWorkerAsync()
    End Sub

    Public Sub CloseSplashScreen()
        m_Running = False
        ' Mono's modal loop of the main form disables every open form, this one on its own thread
        ' too, and a disabled form ignores Close; so it is enabled first, as it is on Windows.
        m_frmSplashScreen.Enabled = True
        m_frmSplashScreen.Close()
    End Sub

    Private Sub m_SplashScreenBW_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_SplashScreenBW.DoWork
        System.Windows.Forms.Application.EnableVisualStyles()
        ' Application.Run gives the worker thread its own message loop and blocks it until the
        ' form closes, which ends the worker. A form already closed before it ran was disposed, and
        ' Run then throws, which also ends the worker.
        System.Windows.Forms.Application.Run(m_frmSplashScreen)
    End Sub
End Class
