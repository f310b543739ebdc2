Imports System.Windows.Forms
Imports System.Data
Imports CommonRoutines

Public Class frmUpgradeDatabaseAdvisor
    ''' <summary>
    ''' Prefix joined to a method name in each LogError call, so a logged error shows which routine
    ''' of this form raised it.
    ''' </summary>
    Const cMyClass = "frmUpgradeDatabaseAdvisor."

    ''' <summary>
    ''' Must be set by the caller before the form is loaded or any public member is used, because
    ''' every routine here reads it directly.
    ''' </summary>
    Public db As DBAccess
    ''' <summary>
    ''' Set to True by the Load handler, so a caller can tell whether the advisory has been shown.
    ''' </summary>
    Private m_HasBeenDisplayed As Boolean = False
    Private m_UpdateRequired As Boolean

    Public Property HasBeenDisplayed() As Boolean
        Get
            Return m_HasBeenDisplayed
        End Get
        Set(ByVal Value As Boolean)
            m_HasBeenDisplayed = Value
        End Set
    End Property

    ''' <summary>
    ''' Every read queries the database again. It returns True only when ctlDBVersion holds exactly
    ''' one row and that row's dotted version differs from "7.1.0". For example, a row of 6, 3, 2
    ''' gives "6.3.2", which sets the labels to "Current Version: 6.3.2" and "Latest Version:
    ''' 7.1.0".
    ''' </summary>
    Public ReadOnly Property UpdateRequired() As Boolean
        Get
            'Populate form and determine if an upgrade is required.
            Dim strVers As String
            Dim tBL As DataTable
            Dim rLoc As DataRow
            Try
                'Default
                m_UpdateRequired = False

                'Is the connection open?
                If db.IsDBOpen() Then

                    'Get the current database version number
                    tBL = New DataTable
                    db.FillDataTable("SELECT Major, Minor, Revision FROM ctlDBVersion", tBL)
                    ' Zero rows or more than one row leave the result at its default of False.
                    If tBL.Rows.Count = 1 Then
                        'We have a row
                        rLoc = tBL.Rows(0)
                        ' A DBNull column makes CStr throw; the Catch below then logs it and False
                        ' is returned.
                        strVers = CStr(rLoc(0)) & "." & CStr(rLoc(1)) & "." & CStr(rLoc(2))

                        'Compare
                        If strVers <> "7.1.0" Then
                            'If different , then add to labels
                            lblCurrentVersion.Text = "Current Version: " & strVers
                            lblLatestVersion.Text = lblLatestVersion.Text.Replace("x.x.x", "7.1.0")
                            'and flag for upgrade
                            m_UpdateRequired = True


                        End If

                    End If

                End If

            Catch ex As Exception
                ' The exception is logged and not raised again, so a failed read reports that no
                ' upgrade is needed.
                LogError(cMyClass & "UpdateRequired", ex, False)

            End Try
            Return m_UpdateRequired

        End Get
    End Property


    ''' <summary>
    ''' Fills the version labels as UpdateRequired does but skips the comparison, so the advisory
    ''' can be shown even when the versions already match.
    ''' </summary>
    Public Sub ForceAdvisory()
        'Populate form and determine if an upgrade is required.
        Dim strVers As String
        Dim tBL As DataTable
        Dim rLoc As DataRow
        Try
            'Is the connection open?
            If db.IsDBOpen() Then

                'Get the current database version number
                tBL = New DataTable
                db.FillDataTable("SELECT Major, Minor, Revision FROM ctlDBVersion", tBL)
                If tBL.Rows.Count = 1 Then
                    'We have a row
                    rLoc = tBL.Rows(0)
                    strVers = CStr(rLoc(0)) & "." & CStr(rLoc(1)) & "." & CStr(rLoc(2))

                    'Add to labels
                    lblCurrentVersion.Text = "Current Version: " & strVers
                    lblLatestVersion.Text = lblLatestVersion.Text.Replace("x.x.x", "7.1.0")
                End If

            End If

        Catch ex As Exception
            LogError(cMyClass & "ForceAdvisory", ex, False)

        End Try

    End Sub

    ''' <summary>
    ''' Takes the path from the connection string by position: the second semicolon segment with a
    ''' fixed-length prefix removed and trailing quotes trimmed. When the first segment lacks
    ''' "Microsoft.Jet", the third segment is appended after a backslash.
    ''' </summary>
    Private Sub frmUpgradeDatabaseAdvisor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strArr() As String
        Dim strConnect As String

        'Get the database path from the DB connection sting
        strConnect = db.ConnectionString
        strArr = strConnect.Split(";"c)
        ulblDatabasePath.Text = strArr(1).Substring(13).TrimEnd("'"c)
        If strArr(0).IndexOf("Microsoft.Jet") = -1 Then
            ulblDatabasePath.Text = ulblDatabasePath.Text & "\" & strArr(2).Substring(17).TrimEnd("'"c)
        End If
        m_HasBeenDisplayed = True

    End Sub

    ''' <summary>
    ''' Runs while this dialog is still open. The Upgrade button's DialogResult of Yes closes this
    ''' form only after the modal create form returns.
    ''' </summary>
    Public Sub UpgradeDatabase()
        Dim strArr() As String
        Dim frmDBCreate As frmCreateDataBase

        Try
            frmDBCreate = New frmCreateDataBase
            'Get the database path from the DB connection sting
            strArr = db.ConnectionString.Split(";"c)

            'Set up the Create form
            frmDBCreate.UpgradeRequired = True
            frmDBCreate.FirstTime = False
            frmDBCreate.Connection = db.ConnectionString
            If db.ConnectionString.IndexOf("Microsoft.Jet") <> -1 Then
                frmDBCreate.DBTypeToCreate = CreateDatabase.DB_Type.Jet
                ' The file name is the text after the first single quote, with trailing quotes
                ' trimmed, so "Data Source='C:\a.mdb'" gives C:\a.mdb.
                frmDBCreate.JetFileName = strArr(1).Substring(strArr(1).IndexOf("'") + 1).TrimEnd("'"c)
            Else
                frmDBCreate.DBTypeToCreate = CreateDatabase.DB_Type.MSQL
                frmDBCreate.JetFileName = ""
                ' IndexOf here is case-sensitive, so only the exact lower-case text "integrated
                ' security" stops the password from being appended.
                If db.ConnectionString.IndexOf("integrated security") = -1 Then
                    frmDBCreate.Connection &= "password=" & db.Password & ";"
                End If
            End If

            'Show it
            frmDBCreate.ShowDialog()

        Catch ex As Exception
            LogError(cMyClass & "UpgradeDatabase", ex, False)
        Finally
            If frmDBCreate IsNot Nothing Then frmDBCreate.Dispose()
        End Try
    End Sub

    Private Sub ubtnUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ubtnUpgrade.Click
        UpgradeDatabase()

    End Sub
End Class
