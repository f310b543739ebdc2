Imports System.IO

''' <summary>
''' Online update check and download, used through its My.Forms default instance. Reading Status
''' asks the update service for the latest version and compares it with this build; when a newer
''' one is ready, ShowDialog offers it, downloads it through frmDownloadFile and starts the setup
''' program, after which Installing is True and the caller closes the console.
''' </summary>
Public Class frmUpgrade

    Private Const cMyClass As String = "frmUpgrade."
    ''' <summary>
    ''' Milliseconds to wait for the update service, so an unreachable server gives
    ''' NoServerConnection instead of holding up start-up.
    ''' </summary>
    Private Const cServiceTimeout As Integer = 10000

    Public Enum eUpgradeStatus
        DownloadReady
        NoneAvailable
        NoServerConnection
        ExpiredLicence
    End Enum

    ''' <summary>
    ''' Set once the setup program has been started; the caller then exits so it can replace the
    ''' console's files.
    ''' </summary>
    Public Installing As Boolean = False

    ''' <summary>
    ''' The service's last answer, read by Status and shown by Load.
    ''' </summary>
    Private m_Latest As UpdateWS.VersionRecord

    ''' <summary>
    ''' Asks the service each time it is read, so Help > Check for updates gets a fresh answer
    ''' whatever was found at start-up. A failed call gives NoServerConnection; an answer that is
    ''' not a newer version gives NoneAvailable; a newer version released after the licence's
    ''' support ran out gives ExpiredLicence.
    ''' </summary>
    Public ReadOnly Property Status() As eUpgradeStatus
        Get
            Trace.WriteLine(cMyClass & "Status")
            Try
                Dim ws As New UpdateWS.AuditConsoleUpdate
                ws.Timeout = cServiceTimeout
                m_Latest = ws.GetLatestVersion()
            Catch ex As Exception
                Trace.WriteLine(cMyClass & "Status No server connection " & ex.Message)
                Return eUpgradeStatus.NoServerConnection
            End Try
            Dim Latest As Version = Nothing
            If m_Latest Is Nothing OrElse Not Version.TryParse(m_Latest.Version, Latest) OrElse Latest <= RunningVersion() Then
                Return eUpgradeStatus.NoneAvailable
            End If
            Trace.WriteLine(cMyClass & "Status Version " & m_Latest.Version & " released " & m_Latest.ReleaseDate)
            If SupportExpired(m_Latest.ReleaseDate) Then Return eUpgradeStatus.ExpiredLicence
            Return eUpgradeStatus.DownloadReady
        End Get
    End Property

    Private Function RunningVersion() As Version
        Return GetType(frmUpgrade).Assembly.GetName().Version
    End Function

    ''' <summary>
    ''' Same rule as frmLicence: a licence covers builds released up to its YYMMDD expiry date. A
    ''' licence that does not decode (the demo) or carries no such date has no support to expire.
    ''' </summary>
    Private Function SupportExpired(ByVal ReleaseDate As String) As Boolean
        Try
            Dim d As New Licence.Decode
            Dim Released As Date
            If d.DecodeLicence(UserSettings.Licence).Length > 0 Then Return False
            Dim Expiry As String = d.LicenceDetail.ExpiryDate.Trim
            If Expiry.Length <> 6 OrElse Not Date.TryParse(ReleaseDate, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Released) Then Return False
            Return New Date(2000 + CInt(Expiry.Substring(0, 2)), CInt(Expiry.Substring(2, 2)), CInt(Expiry.Substring(4, 2))) < Released
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "SupportExpired Err " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub frmUpgrade_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersions.Text = "Installed version: " & RunningVersion().ToString & vbCrLf & _
                           "New version: " & m_Latest.Version & "  (released " & m_Latest.ReleaseDate & ")"
        chkDoNotShow.Checked = UserSettings.Option_DoNotShowUpgradeMessages
    End Sub

    ''' <summary>
    ''' Downloads the setup program into the temp folder and starts it. A failed download or start
    ''' is reported and leaves the dialog open with Installing False.
    ''' </summary>
    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        Trace.WriteLine(cMyClass & "btnDownload_Click")
        Try
            Dim SetupFile As String = Path.Combine(Path.GetTempPath(), "AuditConsoleSetup_" & m_Latest.Version & ".exe")
            If File.Exists(SetupFile) Then File.Delete(SetupFile)
            Dim dl As New frmDownloadFile
            dl.FileName = Path.GetFileName(SetupFile)
            dl.FilePath = SetupFile
            If dl.ShowDialog(Me) <> DialogResult.OK OrElse Not File.Exists(SetupFile) OrElse New FileInfo(SetupFile).Length = 0 Then
                MessageBox.Show("The upgrade could not be downloaded", "galnoFen Upgrade", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Process.Start(SetupFile)
            Installing = True
            CloseMe(DialogResult.OK)
        Catch ex As Exception
            LogError(cMyClass & "btnDownload_Click", ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        CloseMe(DialogResult.Cancel)
    End Sub

    ''' <summary>
    ''' Keeps the "do not show" choice, which makes Utils.Main skip the start-up check.
    ''' </summary>
    Private Sub CloseMe(ByVal Result As DialogResult)
        UserSettings.Option_DoNotShowUpgradeMessages = chkDoNotShow.Checked
        Me.DialogResult = Result
        Me.Hide()
    End Sub

End Class
