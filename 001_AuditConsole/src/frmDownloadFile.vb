' Downloads one file asynchronously as soon as the form is shown, and closes the form when the
' transfer ends. FileName and FilePath must be set before the form is shown. The file is fetched
' from the AuditConsole_WebSite setting followed by "wdsl/update/" and FileName, and saved to
' FilePath. The completion handler sets DialogResult to Abort on an error or cancellation,
' otherwise to OK.
Imports System.Net

Public Class frmDownloadFile

#Region "Private Declarations"

    Private m_FileName As String
    Private m_FilePath As String

#End Region

#Region "Properties"

    WriteOnly Property FileName() As String
        Set(ByVal value As String)
            m_FileName = value
        End Set
    End Property
    WriteOnly Property FilePath() As String
        Set(ByVal value As String)
            m_FilePath = value
        End Set
    End Property

#End Region

#Region "Private Methods"

    Private Sub frmDownloadFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.pbProgress.Enabled = True
    End Sub

    Private Sub DownloadFileCallback(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' Error and cancellation are both treated as failure, so the caller sees Abort and cannot
        ' tell the two apart.
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
        Me.Close()
    End Sub

    Private Sub frmDownloadFile_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim wc As New WebClient
        wc.Credentials = New NetworkCredential()
        AddHandler wc.DownloadFileCompleted, AddressOf DownloadFileCallback

        ' No separator is added, so the setting has to end with a slash for the path to join
        ' correctly.
        Dim uri As Uri = New Uri(My.Settings.AuditConsole_WebSite & "wdsl/update/" & m_FileName)
        wc.DownloadFileAsync(uri, m_FilePath)

    End Sub
#End Region

End Class
