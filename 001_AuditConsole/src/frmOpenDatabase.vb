Option Strict On
Option Explicit On
Partial Public Class frmOpenDatabase

#Region " Data Members "
    ''' <summary>
    ''' Prefix joined with a procedure name to label errors sent to Utils.LogError, giving for
    ''' example "frmOpenDatabase.EnableDisableOpen".
    ''' </summary>
    Private Const cMyClass As String = "frmOpenDatabase."
    ''' <summary>
    ''' Stays False while InitializeComponent runs, so EnableDisableOpen returns at once. That
    ''' matters because the designer sets initial values such as txtSQLServerName "(local)" and
    ''' rbtnSQLNTIntregrated.Checked before UltraTabControl1 is constructed, and those changes raise
    ''' handlers that read the tab control.
    ''' </summary>
    Private m_InitComplete As Boolean = False
    ''' <summary>
    ''' Read only by btnBrowse_Click as the file dialog's starting folder; it stays Nothing unless
    ''' the caller sets InitialDirectory.
    ''' </summary>
    Private m_InitialDirectory As String
    ''' <summary>
    ''' Set through CreateDB. It decides the button caption and whether Browse demands an existing
    ''' file.
    ''' </summary>
    Private m_CreateDatabase As Boolean = False
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_InitComplete = True
        ' Starts on the Access/Jet tab. The Load handler sets btnOpen's state for the inputs the
        ' caller has filled in by then.
        UltraTabControl1.Tabs(0).Selected = True
    End Sub

#Region " Properties "
    ''' <summary>
    ''' The values must equal the tab indices in the order the designer adds the tabs (Access/Jet,
    ''' MSDE, SQL server), because DBTypeSelected casts directly between the enum and
    ''' SelectedTab.Index.
    ''' </summary>
    Public Enum dbType
        Jet = 0
        MSDE = 1
        SQL = 2
    End Enum
    Public Enum SQLSecurityMode
        Integrated = 0
        SpecificUserName = 1
    End Enum
    Public Property InitialDirectory() As String
        Get
            Return m_InitialDirectory
        End Get
        Set(ByVal Value As String)
            m_InitialDirectory = Value
        End Set
    End Property
    ''' <summary>
    ''' A value outside 0 to 2 would index past the Tabs collection in the setter.
    ''' </summary>
    Public Property DBTypeSelected() As dbType
        Get
            Return CType(UltraTabControl1.SelectedTab.Index, dbType)
        End Get
        Set(ByVal Value As dbType)
            UltraTabControl1.Tabs(CType(Value, Integer)).Selected = True
        End Set
    End Property
    ''' <summary>
    ''' The getter appends ".mdb" only when Path.GetExtension finds no extension. For example,
    ''' "C:\data\audit" returns "C:\data\audit.mdb", while "audit.bak" is returned unchanged. An
    ''' empty box returns ".mdb". The setter stores the text as given.
    ''' </summary>
    Public Property JetFileName() As String
        Get
            ' Add .mdb extension if there is none
            If System.IO.Path.GetExtension(txtJetFileName.Text) = "" Then
                Return txtJetFileName.Text & ".mdb"
            Else
                Return txtJetFileName.Text
            End If
        End Get
        Set(ByVal Value As String)
            txtJetFileName.Text = Value
        End Set
    End Property
    Public Property SQLServerName() As String
        Get
            Return txtSQLServerName.Text
        End Get
        Set(ByVal Value As String)
            txtSQLServerName.Text = Value
        End Set
    End Property
    Public Property SQLDatabaseName() As String
        Get
            Return txtSQLDatabaseName.Text
        End Get
        Set(ByVal Value As String)
            txtSQLDatabaseName.Text = Value
        End Set
    End Property
    Public Property SQLUserName() As String
        Get
            Return txtSQLUserName.Text
        End Get
        Set(ByVal Value As String)
            txtSQLUserName.Text = Value
        End Set
    End Property
    Public Property SQLPassword() As String
        Get
            Return txtSQLPassword.Text
        End Get
        Set(ByVal Value As String)
            txtSQLPassword.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Set this before showing the dialog. btnBrowse_Click reads the flag to turn off
    ''' CheckFileExists, so that a new file name can be chosen when creating.
    ''' </summary>
    Public Property CreateDB() As Boolean
        Get
            Return m_CreateDatabase
        End Get
        Set(ByVal Value As Boolean)
            m_CreateDatabase = Value
            If Value Then
                btnOpen.Text = "Create"
            Else
                btnOpen.Text = "Open"
            End If
        End Set
    End Property
    ''' <summary>
    ''' Any value other than Integrated selects the user/password option. Checking a radio button
    ''' raises its CheckedChanged handler, which enables or disables the credential boxes.
    ''' </summary>
    Public Property SQLSecurityToUse() As SQLSecurityMode
        Get
            If rbtnSQLNTIntregrated.Checked Then
                Return SQLSecurityMode.Integrated
            Else
                Return SQLSecurityMode.SpecificUserName
            End If
        End Get
        Set(ByVal Value As SQLSecurityMode)
            If Value = SQLSecurityMode.Integrated Then
                rbtnSQLNTIntregrated.Checked = True
            Else
                rbtnSQLUserPassword.Checked = True
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The Enabled test means a click that reaches this handler while required fields are
    ''' incomplete leaves the dialog open. Hide rather than Close keeps the controls alive, so the
    ''' caller can still read the properties after the dialog returns.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        System.Diagnostics.Trace.WriteLine("frmOpenDatabase.btnOpen_Click")
        If btnOpen.Enabled Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
            Windows.Forms.Application.DoEvents()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        System.Diagnostics.Trace.WriteLine("frmOpenDatabase.btnCancel_Click")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
        Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' When creating, CheckFileExists is off so a name that doesn't exist yet is accepted. Writing
    ''' the chosen name into txtJetFileName raises TextChanged, which re-evaluates btnOpen before
    ''' focus moves to it.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        System.Diagnostics.Trace.WriteLine("frmOpenDatabase.btnBrowse_Click")
        OpenFileDialog1.InitialDirectory = m_InitialDirectory
        OpenFileDialog1.ValidateNames = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.CheckFileExists = Not m_CreateDatabase
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtJetFileName.Text = OpenFileDialog1.FileName
            btnOpen.Focus()
        End If
    End Sub

    Private Sub txtJetFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJetFileName.TextChanged
        EnableDisableOpen()
    End Sub
    ''' <summary>
    ''' This runs on both checking and unchecking, and sets the boxes without testing Checked. Its
    ''' partner handler does the same with the opposite values.
    ''' </summary>
    Private Sub rbtnSQLNTIntregrated_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnSQLNTIntregrated.CheckedChanged
        txtSQLUserName.Enabled = False
        txtSQLPassword.Enabled = False
        EnableDisableOpen()
    End Sub
    Private Sub rbtnSQLUserPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnSQLUserPassword.CheckedChanged
        txtSQLUserName.Enabled = True
        txtSQLPassword.Enabled = True
        EnableDisableOpen()
    End Sub
    ''' <summary>
    ''' This is the single place that decides whether btnOpen is enabled, and every input handler
    ''' calls it. On the SQL tab, for example, server "(local)", database "Audit" and user/password
    ''' mode with an empty user name leave the button disabled. Typing "auditor" enables it. The
    ''' password box is never checked, so an empty password is accepted.
    ''' </summary>
    Private Sub EnableDisableOpen()
        '**************************************************************
        '* Procedure: frmOpenDatabase.EnableDisableOpen
        '*    Purpose: Enable disable the open button
        '*
        '* Parameters: None
        '**************************************************************

        If Not m_InitComplete Then Return
        Try
            ' The case values are literal tab indices matching dbType: 0 is Jet, 1 is MSDE and 2
            ' is SQL.
            Select Case UltraTabControl1.SelectedTab.Index()
                Case 1
                    System.Diagnostics.Trace.WriteLine("frmOpenDatabase.EnableDisableOpen MSDE")
                    ' The MSDE tab can be confirmed only after the user ticks the checkbox.
                    btnOpen.Enabled = chkUseMSDE.Checked
                Case 0
                    System.Diagnostics.Trace.WriteLine("frmOpenDatabase.EnableDisableOpen Jet")
                    btnOpen.Enabled = (txtJetFileName.Text.Length > 0)
                Case 2
                    System.Diagnostics.Trace.WriteLine("frmOpenDatabase.EnableDisableOpen SQL")
                    ' Cleared first, so any unmet SQL condition below leaves the button disabled.
                    btnOpen.Enabled = False
                    If txtSQLServerName.Text.Length > 0 And txtSQLDatabaseName.Text.Length > 0 Then
                        If rbtnSQLUserPassword.Checked Then
                            ' Check for user name
                            If txtSQLUserName.Text.Length > 0 Then btnOpen.Enabled = True
                        Else
                            btnOpen.Enabled = True
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Failures are logged rather than raised, so a handler never fails because of the
            ' button-state check.
            Const cProcedure As String = cMyClass & "EnableDisableOpen"
            Utils.LogError(cProcedure, ex, False)
        End Try
    End Sub

    Private Sub txtSQLServerName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSQLServerName.TextChanged
        EnableDisableOpen()
    End Sub

    Private Sub txtSQLDatabaseName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSQLDatabaseName.TextChanged
        EnableDisableOpen()
    End Sub

    ''' <summary>
    ''' The password box has no TextChanged handler because the password never affects the button
    ''' state.
    ''' </summary>
    Private Sub txtSQLUserName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSQLUserName.TextChanged
        EnableDisableOpen()
    End Sub

    Private Sub frmOpenDatabase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Diagnostics.Trace.WriteLine("frmOpenDatabase.frmOpenDatabase_Load")
        EnableDisableOpen()
    End Sub

    ''' <summary>
    ''' Ticking or clearing the MSDE checkbox recalculates the button, following the Case 1 rule.
    ''' </summary>
    Private Sub chkUseMSDE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseMSDE.CheckedChanged
        EnableDisableOpen()
    End Sub

    ''' <summary>
    ''' The designer sets KeyPreview True, so these keys reach the form even when a child control
    ''' has focus. Ctrl+F4 hides the dialog with DialogResult.Ignore, which callers can tell apart
    ''' from OK and Cancel. F1 opens UserSettings.HelpFileName, and any failure is only logged.
    ''' </summary>
    Private Sub frmOpenDatabase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        System.Diagnostics.Trace.WriteLine("frmOpenDatabase.frmOpenDatabase_KeyDown")
        If e.KeyCode = Windows.Forms.Keys.F4 And e.Control Then
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
            Me.Hide()
        End If
        If e.KeyCode = Windows.Forms.Keys.F1 Then
            Try
                Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Const cProcedure As String = cMyClass & "frmOpenDatabase_KeyDown"
                Utils.LogError(cProcedure, ex, False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Tab changes made through DBTypeSelected or the constructor don't pass through this handler;
    ''' the Load handler sets the button for those made before the dialog shows.
    ''' </summary>
    Private Sub UltraTabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTabControl1.Click
        '**************************************************************
        '* Procedure: frmOpenDatabase.UltraTabControl1_Click
        '*    Purpose: Make sure the open/create button is in the correct state.
        '*
        '* Parameters: sender, e
        '**************************************************************
        EnableDisableOpen()
    End Sub
End Class
