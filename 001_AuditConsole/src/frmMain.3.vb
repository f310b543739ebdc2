Option Explicit On

#Region " Imports "

Imports System.Windows.Forms
Imports System.Resources
Imports VB = Microsoft.VisualBasic

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinEditors
Imports System.Threading

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Main Form Declarations "

    Public Property ShowAsMinimizeAtStartup() As Boolean
        Get
            Return Me.m_ShowAsMinimizeAtStartup
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ShowAsMinimizeAtStartup = Value
        End Set
    End Property

    Public Property InitalDBType() As String
        Get
            Return Me.m_InitalDBType
        End Get
        Set(ByVal Value As String)
            Me.m_InitalDBType = Value
        End Set
    End Property

#End Region

#Region " OnThreadException "

    ''' <summary>
    ''' The signature matches the ThreadExceptionEventHandler delegate, so this can be attached to
    ''' Application.ThreadException; it traces and passes t.Exception to Utils.LogError with False
    ''' as the third argument, and does not rethrow.
    ''' </summary>
    Public Sub OnThreadException(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
        Trace.WriteLine("frmMain.OnThreadException")
        Dim m As New frmShowMessage

        Trace.WriteLine("frmMain.OnThreadException Exception")
        Utils.LogError("frmMain.OnThreadException", t.Exception, False)

    End Sub

#End Region

#Region " FormClosed "

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Trace.WriteLine("frmMain.frmMain_FormClosed")
        ' Close is called only when IsDBOpen reports an open database, so closing the window with
        ' nothing open skips it.
        If m_db.IsDBOpen() Then
            Trace.WriteLine("frmMain.frmMain_FormClosed Closing database")
            m_db.Close()
        End If
    End Sub

#End Region

End Class
