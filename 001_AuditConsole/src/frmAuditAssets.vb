Imports System.Threading
Imports System.Xml

''' <summary>
''' Network audit form. It lists the network resources handed in through UpdateNetworkResource
''' (Domain and ServerName rows of the scan) in a four-column table, lets the user pick rows or add
''' a machine by name or IP address, and audits the chosen machines one by one on a worker thread:
''' RemoteAudit.DoWMIAudit collects each machine, and LoadAsset stores the result through this
''' form's own database object, as frmAudit and frmLoadAsset do for a single machine. Machines that
''' cannot be audited go into the shared FailedAssetList as Domain\ServerName, the key the network
''' tree looks up. The form is created once and only hidden between uses; Options closes it with
''' Yes so the main form opens the scan options.
''' </summary>
Public Class frmAuditAssets

    Const cMyClass As String = "frmAuditAssets."
    Const cLicenceLimit As String = "Licence limit reached"

    ''' <summary>
    ''' Machines whose audit failed, as Domain\ServerName (for example "IP Address\10.0.0.5"). The
    ''' main form adds single-machine failures, reads it to colour the network tree and clears it.
    ''' </summary>
    Public Shared FailedAssetList As New Specialized.StringCollection

    ''' <summary>
    ''' Database object used only by the worker thread while a run is going; the connection is
    ''' closed after each run.
    ''' </summary>
    Private m_db As DBAccess
    Private m_hWnd As IntPtr
    Private m_RegKeyToCollect As DataTable
    ''' <summary>
    ''' The grid's table. Column order (0 Audit?, 1 Domain, 2 Asset, 3 Status) is what every
    ''' Cells(n) and row index in this class assumes.
    ''' </summary>
    Private m_dsAssets As DataSet
    Private m_dtAssets As DataTable
    Private m_AuditThread As Thread
    ''' <summary>
    ''' True from Start until the worker has finished its last machine.
    ''' </summary>
    Private m_Running As Boolean = False
    ''' <summary>
    ''' Set by Stop and Shutdown; the worker checks it before each machine.
    ''' </summary>
    Private m_StopRequested As Boolean = False
    ''' <summary>
    ''' Rows chosen when Start was pressed, and the credentials read from the form at that time, so
    ''' the worker never touches the controls.
    ''' </summary>
    Private m_RowsToAudit As New ArrayList
    Private m_UserName As String
    Private m_Password As String
    Private WithEvents m_Audit As RemoteAudit
    Private WithEvents m_LoadAsset As LoadAsset

    Private Delegate Sub SetRowStatusInvoke(ByVal Row As DataRow, ByVal Status As String, ByVal Failed As Boolean)
    Private Delegate Sub ShowProgressInvoke(ByVal Text As String, ByVal MaxProgress As Integer, ByVal Progress As Integer)
    Private Delegate Sub RunCompleteInvoke()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            m_dsAssets = New DataSet
            m_dtAssets = New DataTable("Assets To Audit")
            m_dtAssets.Columns.Add("Audit?", GetType(System.Boolean))
            m_dtAssets.Columns.Add("Domain", GetType(System.String))
            m_dtAssets.Columns.Add("Asset", GetType(System.String))
            m_dtAssets.Columns.Add("Status", GetType(System.String))
            m_dsAssets.Tables.Add(m_dtAssets)
            UltraGrid1.DataSource = m_dsAssets

            UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            ' Column 0 is drawn as a checkbox; BeforeCellActivate toggles it in code.
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Width = 50
            UltraGrid1.DisplayLayout.Bands(0).Columns(1).Width = 120
            UltraGrid1.DisplayLayout.Bands(0).Columns(2).Width = 150
            UltraGrid1.DisplayLayout.Bands(0).Columns(3).Width = 300
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center

            m_db = New DBAccess
            m_db.ConnectionString = UserSettings.DataBaseConnection
        Catch ex As Exception
            Utils.LogError(cMyClass & "New", ex, False)
        End Try
        EnableButtons()
    End Sub

#Region " Properties and shutdown "

    ''' <summary>
    ''' Window that LoadAsset tells, by a posted message, that an asset was stored.
    ''' </summary>
    Public WriteOnly Property Main_hWnd() As IntPtr
        Set(ByVal Value As IntPtr)
            m_hWnd = Value
        End Set
    End Property

    Public WriteOnly Property MainGridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = Value
        End Set
    End Property

    Public WriteOnly Property AltGridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Registry values every audit collects (hive, sub key, value name), handed to each
    ''' RemoteAudit.
    ''' </summary>
    Public Property RegKeyToCollect() As DataTable
        Get
            Return m_RegKeyToCollect
        End Get
        Set(ByVal Value As DataTable)
            m_RegKeyToCollect = Value
        End Set
    End Property

    ''' <summary>
    ''' The scan's AssetsFound table (Domain, ServerName). The list is rebuilt from it with nothing
    ''' chosen; the table itself is only read.
    ''' </summary>
    Public WriteOnly Property UpdateNetworkResource() As DataTable
        Set(ByVal Value As DataTable)
            Trace.WriteLine(cMyClass & "UpdateNetworkResource " & Value.Rows.Count & " rows")
            m_dtAssets.Rows.Clear()
            For Each dr As DataRow In Value.Rows
                m_dtAssets.Rows.Add(New Object() {False, dr("Domain"), dr("ServerName"), ""})
            Next
            EnableButtons()
        End Set
    End Property

    Public Property DataBaseConnection() As String
        Get
            Return m_db.ConnectionString
        End Get
        Set(ByVal Value As String)
            Trace.WriteLine(cMyClass & "DataBaseConnection changed")
            m_db.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Commits and shuts down the database object so that its worker thread lets the
    ''' application exit.
    ''' </summary>
    Public Sub ShutdownDB()
        Trace.WriteLine(cMyClass & "ShutdownDB")
        Try
            m_db.Commit()
            m_db.Shutdown()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks a running audit to stop and waits up to five seconds for the worker to finish the
    ''' current machine.
    ''' </summary>
    Public Sub Shutdown()
        Trace.WriteLine(cMyClass & "Shutdown")
        Try
            If m_AuditThread IsNot Nothing AndAlso m_AuditThread.IsAlive Then
                StopAudit()
                m_AuditThread.Join(5000)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Buttons and grid "

    ''' <summary>
    ''' A click on any cell toggles that row's Audit? box instead of editing it; clicks are ignored
    ''' while a run is going.
    ''' </summary>
    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate
        e.Cancel = True
        If m_Running Then Return
        Try
            e.Cell.Row.Cells(0).Value = Not CBool(e.Cell.Row.Cells(0).Value)
            EnableButtons()
        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraGrid1_BeforeCellActivate", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Checks every row, or clears them all when every row is already checked.
    ''' </summary>
    Private Sub btnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAll.Click
        Dim AllChecked As Boolean = m_dtAssets.Select("[Audit?] = True").Length = m_dtAssets.Rows.Count
        For Each dr As DataRow In m_dtAssets.Rows
            dr(0) = Not AllChecked
        Next
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Adds a machine typed by name or IP address under the "IP Address" domain, already checked.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim frm As New frmAddResourceToAudit
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Trace.WriteLine(cMyClass & "btnAdd_Click " & frm.txtNameIPAddress.Text)
            m_dtAssets.Rows.Add(New Object() {True, "IP Address", frm.txtNameIPAddress.Text.Trim, ""})
            EnableButtons()
        End If
        frm.Dispose()
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Trace.WriteLine(cMyClass & "btnStart_Click")
        Try
            If Not m_db.IsDBOpen Then
                Dim msg As New frmShowMessage
                msg.Text = "Database Access"
                msg.Message = "The database is not open"
                msg.ShowDialog(Me)
                Exit Sub
            End If
            m_RowsToAudit.Clear()
            m_RowsToAudit.AddRange(m_dtAssets.Select("[Audit?] = True"))
            m_UserName = txtUserID.Text.Trim
            m_Password = txtPassword.Text
            m_StopRequested = False
            m_Running = True
            EnableButtons()

            m_AuditThread = New Thread(AddressOf AuditThread)
            m_AuditThread.Name = "Audit Assets Thread"
            m_AuditThread.IsBackground = True
            m_AuditThread.Start()
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnStart_Click", ex, False)
        End Try
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Trace.WriteLine(cMyClass & "btnStop_Click")
        StopAudit()
        btnStop.Enabled = False
    End Sub

    ''' <summary>
    ''' Closes with Yes, which makes the main form open the network scan options.
    ''' </summary>
    Private Sub btnOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptions.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Hide()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The window cannot be closed while a run is going; Stop ends it after the current machine.
    ''' </summary>
    Private Sub frmAuditAssets_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If m_Running AndAlso e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
    End Sub

    Private Sub frmAuditAssets_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Utils.LogError(cMyClass & "frmAuditAssets_KeyDown", ex, False)
            End Try
        End If
    End Sub

    Private Sub EnableButtons()
        Dim AnyChecked As Boolean = m_dtAssets IsNot Nothing AndAlso m_dtAssets.Select("[Audit?] = True").Length > 0
        btnStart.Enabled = Not m_Running AndAlso AnyChecked
        btnStop.Enabled = m_Running
        btnAll.Enabled = Not m_Running
        btnAdd.Enabled = Not m_Running
        btnOptions.Enabled = Not m_Running
        btnClose.Enabled = Not m_Running
        txtUserID.Enabled = Not m_Running
        txtPassword.Enabled = Not m_Running
    End Sub

    Private Sub StopAudit()
        m_StopRequested = True
        Dim Audit As RemoteAudit = m_Audit
        If Audit IsNot Nothing Then Audit.Abort = True
        Dim Load As LoadAsset = m_LoadAsset
        If Load IsNot Nothing Then Load.Abort = True
    End Sub

#End Region

#Region " Worker thread "

    ''' <summary>
    ''' Audits the chosen rows in order. The licence limit and Stop end the run before the next
    ''' machine; an audit that fails, unless it was stopped, adds the machine to FailedAssetList.
    ''' </summary>
    Private Sub AuditThread()
        Trace.WriteLine(cMyClass & "AuditThread " & m_RowsToAudit.Count & " assets")
        Try
            For Each dr As DataRow In m_RowsToAudit
                If m_StopRequested Then Exit For
                If Utils.LicenceLimitReached() Then
                    SetRowStatus(dr, cLicenceLimit, False)
                    Exit For
                End If
                SetRowStatus(dr, "Auditing", False)

                Dim doc As New XmlDocument
                m_Audit = New RemoteAudit(Nothing, doc, dr("Asset").ToString, m_UserName, m_Password)
                m_Audit.RegKeyToCollect = m_RegKeyToCollect
                m_Audit.DoWMIAudit()

                If m_StopRequested Then
                    SetRowStatus(dr, "Audit canceled by user", False)
                ElseIf m_Audit.Result.Length > 0 Then
                    Trace.WriteLine(cMyClass & "AuditThread Failed " & dr("Asset").ToString & " -> " & m_Audit.Result)
                    SetRowStatus(dr, "Audit failed: " & m_Audit.Result, True)
                Else
                    SetRowStatus(dr, "Loading", False)
                    Dim Status As String = LoadAuditedAsset(doc)
                    SetRowStatus(dr, Status, False)
                    If Status = cLicenceLimit Then Exit For
                End If
            Next
        Catch ex As Exception
            Utils.LogError(cMyClass & "AuditThread", ex, False)
        End Try
        Try
            m_Audit = Nothing
            m_LoadAsset = Nothing
            m_db.Close()
            RunComplete()
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "AuditThread Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores one audited document in a transaction of its own and returns the row status. As in
    ''' frmLoadAsset, the work is committed unless the user stopped the load.
    ''' </summary>
    Private Function LoadAuditedAsset(ByVal doc As XmlDocument) As String
        Dim Err As String = m_db.BeginTransaction()
        If Err.Length > 0 Then Return "Load failed: " & Err
        m_LoadAsset = New LoadAsset(Nothing, doc, m_db, m_hWnd)
        m_LoadAsset.LoadFromXMLDoc()
        If m_StopRequested Then
            m_db.RollBack()
            Return "Load canceled by user"
        End If
        m_db.Commit()
        If m_LoadAsset.LicenceLimitReached Then Return cLicenceLimit
        If m_LoadAsset.Result.Length > 0 Then Return "Load failed: " & m_LoadAsset.Result
        Return "Audited"
    End Function

    Private Sub AuditProgress(ByVal sender As Object, ByVal e As RemoteAuditEventArgs) Handles m_Audit.StatChanged
        ShowProgress(e.AssetID & "  " & e.Section & "  " & e.Item, e.MaxProgress, e.Progress)
    End Sub

    Private Sub LoadProgress(ByVal sender As Object, ByVal e As LoadAssetEventArgs) Handles m_LoadAsset.StatChanged
        ShowProgress(e.AssetID & "  " & e.Section, e.MaxProgress, e.Progress)
    End Sub

#End Region

#Region " UI updates from the worker "

    ' BeginInvoke rather than Invoke, so a Shutdown waiting on the UI thread for the worker can
    ' never deadlock with it.

    ''' <summary>
    ''' Writes the row's status and, for a failed audit, adds Domain\Asset to FailedAssetList on the
    ''' UI thread, where the main form also reads the list.
    ''' </summary>
    Private Sub SetRowStatus(ByVal Row As DataRow, ByVal Status As String, ByVal Failed As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New SetRowStatusInvoke(AddressOf SetRowStatus), New Object() {Row, Status, Failed})
            Return
        End If
        Row("Status") = Status
        ' Only audited rows are unticked, so failed or stopped ones can simply be started again.
        If Status = "Audited" Then Row("Audit?") = False
        Dim Key As String = Row("Domain").ToString & "\" & Row("Asset").ToString
        If Failed AndAlso Not FailedAssetList.Contains(Key) Then FailedAssetList.Add(Key)
    End Sub

    Private Sub ShowProgress(ByVal Text As String, ByVal MaxProgress As Integer, ByVal Progress As Integer)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New ShowProgressInvoke(AddressOf ShowProgress), New Object() {Text, MaxProgress, Progress})
            Return
        End If
        lblStatus.Text = Text
        ProgressBar1.Maximum = MaxProgress
        ProgressBar1.Value = Math.Min(Progress, MaxProgress)
    End Sub

    Private Sub RunComplete()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New RunCompleteInvoke(AddressOf RunComplete))
            Return
        End If
        Trace.WriteLine(cMyClass & "RunComplete")
        m_Running = False
        lblStatus.Text = "Complete"
        ProgressBar1.Value = 0
        EnableButtons()
    End Sub

#End Region

End Class
