Imports System
Imports Microsoft.VisualBasic.ControlChars
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading
Imports System.Text.RegularExpressions
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinGrid
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Printing
Imports Infragistics.Win.UltraWinTree
Imports DBAccess = CommonRoutines.DBAccess
Imports DBCallComplete = CommonRoutines.DBCallComplete
Imports System.Management


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "




#End Region

#Region " Refresh TreeView "

    ''' <summary>
    ''' Starts the four-step tree rebuild and returns True only if it issued the first query (the
    ''' version check). The database must be open and the state must be "TreeRefresh.1". The later
    ''' steps run from SQLCmdComplete as each query reports completion, and the tree itself is
    ''' rebuilt only in step 4. A True result therefore means the rebuild has been started, not that
    ''' it has finished.
    ''' </summary>
    Private Function TreeRefresh() As Boolean
        Dim ReallyRefreshTree As Boolean = False

        ' Check that a refresh is not already underway
        Trace.WriteLine("frmMain.TreeRefresh Refresh State " & treeRefreshState)

        Try

            ClearAssetTreeSearch(True)

            ' Static, so it keeps its value across calls. The first call only records the
            ' directory; later calls trace any change of working directory.
            Static LastDir As String = ""
            Dim CurrentDir As String = Environment.CurrentDirectory
            Trace.WriteLine("frmMain.TreeRefresh Current Dir '" & CurrentDir & "'")
            If CurrentDir <> LastDir Then
                If LastDir <> "" Then
                    Trace.WriteLine("frmMain.TreeRefresh Current Dir Changed '" & CurrentDir & "'")
                End If
                LastDir = CurrentDir
            End If


            ' Child nodes are emptied before the database check, so they are cleared even when no
            ' refresh follows.
            rNodeWin32.Nodes.Clear()
            rNodeMac.Nodes.Clear()
            rNodeLinux.Nodes.Clear()
            nNodeDict.Nodes.Clear()
            nNodeGen.Nodes.Clear()
            nNodeLic.Nodes.Clear()
            nNodeOS.Nodes.Clear()

            nNodeComp.Text = cComputerRecords
            rNodeWin32.Text = cWin32ComputerRecords
            rNodeMac.Text = cMacComputerRecords
            rNodeLinux.Text = cLinuxComputerRecords

            If m_db.IsDBOpen Then
                'We already have an open DB so close it and later select it again 
                m_db.Close()
                ' Pumps pending window messages, then blocks the UI thread for a full second
                ' before the database is used again.
                Application.DoEvents()
                System.Threading.Thread.Sleep(1000)


                ' Runs on every call while the database is open, even when a refresh is already
                ' under way.
                Utils.UpdateAssetTotal(m_db)

                '--------------------
                ' Get the Asset data - opens in tree search handler
                '--------------------

                If treeRefreshState = "TreeRefresh.1" Then
                    ' Initialise for the refresh
                    m_dtDBVersion = New DataTable()
                    m_dtTreeAsset = New DataTable()
                    m_dtTreeAssetMap = New DataTable()

                    Dim sSQLcmd As String

                    '--------------------
                    ' Check what DB version we are connected to
                    '--------------------

                    sSQLcmd = "SELECT Major, Minor, Revision FROM ctlDBVersion"
                    ' The state is set before the call, and the job reference carries it in
                    ' parentheses. In VB the parentheses pass a copy of the value, so a ByRef
                    ' parameter cannot change treeRefreshState through it.
                    treeRefreshState = "TreeRefresh.2"
                    m_db.FillDataTable(m_hWnd, _
                                 sSQLcmd, _
                                 m_dtDBVersion, _
                                 New DBCallComplete(AddressOf SQLCmdComplete), _
                                 (treeRefreshState), _
                                 Nothing, _
                                 Nothing, _
                                 Nothing, _
                                 Nothing)

                    Trace.WriteLine("frmMain.TreeRefresh Rebuilding tree")
                    m_panelStatus.Text = "Rebuilding tree"


                    ' This is the only path that returns True.
                    ReallyRefreshTree = True
                Else
                    ' Returns False. The chain that is already running carries on from
                    ' SQLCmdComplete.
                    Trace.WriteLine("frmMain.TreeRefresh Already running state = " & treeRefreshState)

                End If

            Else
                ' With no open database, the user is told, menus are disabled and False is
                ' returned.
                Dim frmShowMessage As New frmShowMessage
                frmShowMessage.Text = "Database connection"
                frmShowMessage.Message = "No database has been selected"
                frmShowMessage.ShowDialog(Me)

                EnableMenus(False)
            End If

        Catch ex As Exception
            Utils.LogError("frmMain.TreeRefresh", ex, False)
        End Try

        Return ReallyRefreshTree
    End Function

    ''' <summary>
    ''' Single completion callback for every FillDataTable issued by this form. An empty m_Error
    ''' means success. The tree steps chain into one another by issuing the next query here, and the
    ''' other references finish a grid load or a history clear. The outer Try logs any exception, so
    ''' none escapes to the caller.
    ''' </summary>
    Private Sub SQLCmdComplete(ByRef JobStatus As DBAccess.JobInfo)

        Try
            ' Defaults used if JobStatus cannot be read. "Unknown" falls to Case Else, and a
            ' non-empty status counts as failure.
            Dim Ref As String = "Unknown"
            Dim Status As String = "Err !!"
            Try
                Ref = CStr(JobStatus.m_JobReference)
                Status = JobStatus.m_Error
            Catch ex As Exception
                ' Don't worry unless we are expecting a table name
            End Try
            Trace.WriteLine("frmMain.SQLCmdComplete ref '" & Ref & "' Status '" & Status & "'")

            Select Case Ref
                '---------------------------------------------
                ' Refresh the asset tree
                '---------------------------------------------
                Case "TreeRefresh.2"
                    ' Got DB version
                    If Status = "" Then

                        ' Default to 7.0.0 if table entry does not exist
                        Dim MajorExpected As Integer = 7
                        ' The expected version comes from a "major.minor.revision" setting. For
                        ' example, "8.1.3" gives 8, 1 and 3. "8.1" has only two parts, so it is
                        ' traced and 7.0.0 is kept. "8.x.3" sets Major to 8, then the parse
                        ' throws, which leaves 8.0.0.
                        Dim MinorExpected As Integer = 0
                        Dim RevisionExpected As Integer = 0
                        Dim SplitExpected() As String
                        Dim SQLCmd As String

                        SplitExpected = UserSettings.DataBaseVersionExpected.Split("."c)

                        If SplitExpected.Length = 3 Then
                            Try
                                MajorExpected = Integer.Parse(SplitExpected(0))
                                MinorExpected = Integer.Parse(SplitExpected(1))
                                RevisionExpected = Integer.Parse(SplitExpected(2))
                            Catch ex As Exception
                                Trace.WriteLine("frmMain.SQLCmdComplete Err " & ex.Message)
                            End Try
                        Else
                            Trace.WriteLine("frmMain.SQLCmdComplete Version format error '" & UserSettings.DataBaseVersionExpected & "'")
                        End If

                        ' If the database version reaches the expected one, the real NetworkAudit
                        ' column is read. Otherwise a literal 0 takes its place, so step 3 always
                        ' receives the same four columns.
                        If Utils.DBVersionEqualOrGreaterThan(Me, _
                                             MajorExpected, _
                                             MinorExpected, _
                                             RevisionExpected, _
                                             m_dtDBVersion, _
                                             True) Then
                            'The version is OK so include the AID and NetworkAudit fields in the query
                            SQLCmd = "SELECT AssetID, AssetType, AID, NetworkAudit FROM Asset ORDER BY AssetType, AssetID"

                            'Prompt to upgrade DB, if required
                            m_frmUpgradeDatabaseAdvisor.db = m_db
                            ' If the advisor returns OK, the form closes and the method returns
                            ' before step 3 is issued. treeRefreshState is left at
                            ' "TreeRefresh.2".
                            If (m_frmUpgradeDatabaseAdvisor.UpdateRequired And Not (m_frmUpgradeDatabaseAdvisor.HasBeenDisplayed)) Then
                                If (m_frmUpgradeDatabaseAdvisor.ShowDialog() = DialogResult.OK) Then
                                    Me.Close()
                                    Return
                                End If
                            End If
                        Else
                            'The revision is too low so show the network audit as 0
                            SQLCmd = "SELECT AssetID, AssetType, AID, 0 AS NetworkAudit FROM Asset ORDER BY AssetType, AssetID"
                        End If

                        If (m_MSAccessPath.Length > 0) AndAlso m_db.IsJet Then
                            UltraToolbarsManager1.Tools("ID_MSAccess").SharedProps.Visible = True
                        Else
                            UltraToolbarsManager1.Tools("ID_MSAccess").SharedProps.Visible = False
                        End If

                        ' Now get the asset tree data
                        treeRefreshState = "TreeRefresh.3"

                        ' Step 3 of the chain: asset rows ordered by type and then ID, so rows of
                        ' one type stay together.
                        m_db.FillDataTable(m_hWnd, _
                                           SQLCmd, _
                                           m_dtTreeAsset, _
                                           New DBCallComplete(AddressOf SQLCmdComplete), _
                                           (treeRefreshState), _
                                           Nothing, _
                                           Nothing, _
                                           Nothing, _
                                           Nothing)
                    Else
                        ' Step 2 failure. The state goes back to idle so the next TreeRefresh can
                        ' start. The connection string is cleared, and the error text is put in
                        ' the status panel tooltip.
                        Trace.WriteLine("frmMain.SQLCmdComplete Failed")
                        EnableMenus(False)
                        treeRefreshState = "TreeRefresh.1"
                        Dim frmShowMessage As New frmShowMessage
                        frmShowMessage.Text = "Database access error"
                        frmShowMessage.Message = Status
                        frmShowMessage.ShowDialog(Me)

                        m_panelDBConn.Text = "Database Error!!"
                        m_db.ConnectionString = Nothing
                        m_panelDBConn.ToolTipText = Status

                        SetDefaultBackGround()
                        m_panelStatus.Text = "Failed to access Database"

                    End If

                Case "TreeRefresh.3"
                    ' Add columns for the network path
                    ' (col 0 = full path in the form computer\name)
                    ' (col 1 is asset type)
                    ' We create an extra column with the full path and one with the short computer name and the name

                    If Status = "" Then

                        ' The columns can be added without a duplicate-name error because
                        ' TreeRefresh creates m_dtTreeAsset anew for each refresh.
                        m_dtTreeAsset.Columns.Add("FullNetworkPath", Type.GetType("System.String"))
                        m_dtTreeAsset.Columns.Add("NetworkPath", Type.GetType("System.String"))
                        For Each Row As DataRow In m_dtTreeAsset.Rows
                            Dim FullNetworkPath As String = ""
                            Dim NetworkPath As String = ""
                            ' Only IDs with exactly one backslash get paths. For example,
                            ' "HOST1.dom.local\Printer" gives FullNetworkPath
                            ' "HOST1.dom.local\Printer" and NetworkPath "HOST1\Printer", because
                            ' the computer part is cut at its first dot. A null ID, an ID with no
                            ' backslash, or "A\B\C" leaves both empty.
                            If Not Row.IsNull(0) Then
                                Dim FullPath As String = CStr(Row(0))
                                Dim p As Integer = FullPath.IndexOf("\")
                                Dim l As Integer = FullPath.LastIndexOf("\")

                                If (p >= 0) AndAlso (p = l) Then
                                    Dim Name As String = FullPath.Substring(p + 1)
                                    Dim Comp As String = FullPath.Substring(0, p)
                                    FullNetworkPath = Comp & "\" & Name

                                    p = Comp.IndexOf(".")
                                    If p >= 0 Then
                                        Comp = Comp.Substring(0, p)
                                    End If

                                    NetworkPath = Comp & "\" & Name

                                End If

                            End If
                            Row("FullNetworkPath") = FullNetworkPath
                            Row("NetworkPath") = NetworkPath
                        Next


                        ' Now get the map for the tree
                        Dim SQLCmd As String = "SELECT TableAlias, AssetType, TableName FROM ctlAssetTableMap ORDER BY TableAlias"
                        ' Step 4 of the chain: the alias-to-table map that TreeDoRefresh uses
                        ' together with the asset rows.
                        treeRefreshState = "TreeRefresh.4"

                        m_db.FillDataTable(m_hWnd, _
                                     SQLCmd, _
                                     m_dtTreeAssetMap, _
                                     New DBCallComplete(AddressOf SQLCmdComplete), _
                                     (treeRefreshState), _
                                     Nothing, _
                                     Nothing, _
                                     Nothing, _
                                     Nothing)
                    Else
                        ' Step 3 failure takes the same reset and reporting path as step 2.
                        Trace.WriteLine("frmMain.SQLCmdComplete Failed")
                        EnableMenus(False)
                        treeRefreshState = "TreeRefresh.1"
                        Dim frmShowMessage As New frmShowMessage
                        frmShowMessage.Text = "Database access error"
                        frmShowMessage.Message = Status
                        frmShowMessage.ShowDialog(Me)

                        m_panelDBConn.Text = "Database Error!!"
                        m_db.ConnectionString = Nothing
                        m_panelDBConn.ToolTipText = Status

                        SetDefaultBackGround()
                        m_panelStatus.Text = "Failed to access Database"

                    End If

                Case "TreeRefresh.4"
                    ' Got data so refresh tree
                    If Status = "" Then

                        'm_dtTreeAsset has all the assets in the DB sorted by AssetType
                        'm_dtTreeAssetMap links the tables namely (Corp Policy, Compliance, Computer Records etc)
                        'Now do the refresh
                        Try
                            ' An exception from TreeDoRefresh is only traced. The status text is
                            ' still cleared afterwards.
                            TreeDoRefresh()
                        Catch ex As Exception
                            Trace.WriteLine("frmMain.SQLCmdComplete Err " & ex.Message)
                        End Try
                        m_panelStatus.Text = ""
                    Else
                        ' Unlike the earlier steps, this failure path does not reset the state
                        ' itself. The reset below, along with the selection restore and the loaded
                        ' flag, runs whether step 4 succeeded or failed.
                        EnableMenus(False)
                        Dim frmShowMessage As New frmShowMessage
                        frmShowMessage.Text = "Database access error"
                        frmShowMessage.Message = Status
                        frmShowMessage.ShowDialog(Me)

                        m_panelDBConn.Text = "Database Error!!"
                        m_db.ConnectionString = Nothing
                        m_panelDBConn.ToolTipText = Status

                        SetDefaultBackGround()
                        m_panelStatus.Text = "Failed to access Database"

                    End If

                    ' Len of a Nothing string is 0 in VB, so an unset saved tag skips the restore.
                    ' Because of the flag, the restore happens only once.
                    If (Not m_FormMainLoaded) And (Len(UserSettings.SelectedAssetTreeTag) > 0) Then
                        SelectNodeContainingTag(UserSettings.SelectedAssetTreeTag, UltraTree1.Nodes)
                    End If
                    m_FormMainLoaded = True

                    ' Back to idle, so the next TreeRefresh can start a new chain.
                    treeRefreshState = "TreeRefresh.1"

                    '---------------------------------------------------
                    ' Run a report from the grid
                    '---------------------------------------------------

                Case "LoadGrid.2"
                    ' On a failed grid query the report and dataset are forgotten and the grid
                    ' keeps its previous binding.
                    If Status.Length > 0 Then
                        Dim frmShowMessage As New frmShowMessage
                        frmShowMessage.Text = "Database Access"
                        frmShowMessage.Message = Status
                        frmShowMessage.ShowDialog(Me)
                        m_CurrentReport = Nothing
                        m_CurrentDS = Nothing
                        Return
                    End If

                    ' First free up the current DS
                    UltraGrid1.DataSource = New DataTable
                    ' Lets the grid process pending messages while it is bound to the empty table,
                    ' before the new result is bound.
                    Application.DoEvents()

                    ' Now create the new one
                    m_InCardView = False
                    ' The SQL text stored here is what the history-clear completions run again.
                    m_CurrentReport = JobStatus.m_SqlCmd 'reportname takes the name of query to run e.g select * from ctlagenterminology


                    m_CurrentDS = New DataSet
                    ' A DataTable can belong to only one DataSet, and Add throws if the filled
                    ' table already belongs to another. The outer Catch would log that exception.
                    m_CurrentDS.Tables.Add(JobStatus.m_DataTableToFill)
                    With UltraGrid1.DisplayLayout
                        ' Reset drops the previous report's layout, so column and edit settings do
                        ' not carry over. The read-only default set here is then loosened
                        ' according to m_RowEdit.
                        .Reset()
                        .Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
                    End With

                    Dim NRows As Integer = JobStatus.m_DataTableToFill.Rows.Count
                    Select Case m_RowEdit
                        Case RowEditMode.AddUpdateGenEquipSingleRow
                            UltraGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop
                            UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True
                            ' Forcing 2 sends single-row edit mode to the table view with its
                            ' fixed add-row, even when the result has 0 or 1 rows.
                            NRows = 2 'Don't expect to see more than one row anyway
                        Case RowEditMode.UpdateGenEquipMultiRow, _
                             RowEditMode.UpdateAdmin, _
                             RowEditMode.UpdateUserDefined 'Users and GUI group reports in admin
                            UltraGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.Yes
                            UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True
                        Case RowEditMode.NoEdit

                        Case Else
                            Trace.WriteLine("frmMain.SQLCmdComplete Unknown RowEdit format. " & m_RowEdit.ToString)
                    End Select


                    ' Picks the view from the row count. 0 rows gets a blank row and a card. 1 row
                    ' is decrypted and shown as a card. 2 or more rows are decrypted and shown as
                    ' a sortable table with renamed columns.
                    Select Case NRows
                        Case 0  ' And only for General Equipment
                            ' Create an empty row ready for adding a new row
                            Dim NewRow As DataRow
                            ' This case applies to any zero-row result unless single-row edit mode
                            ' has forced NRows to 2. The blank row is not decrypted.
                            NewRow = JobStatus.m_DataTableToFill.NewRow()
                            JobStatus.m_DataTableToFill.Rows.Add(NewRow)

                            ' Change to card view
                            Dim dt As DataTable = Utils.CreateCardView(m_CurrentReport, JobStatus.m_DataTableToFill, m_dtGridColumnMap, m_CardViewRealNames)
                            m_InCardView = True
                            UltraGrid1.DataSource = dt
                            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
                            UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select
                            ' Set the colour of the column header names
                            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainColor
                            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltColor
                            ' Column 0 of the card table uses the default control background
                            ' instead of the alternating row colours.
                            UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.BackColor = System.Windows.Forms.Control.DefaultBackColor
                        Case 1
                            ' Decryption happens before the card is built, so the card shows the
                            ' decrypted values.
                            Utils.DecryptFields(JobStatus.m_DataTableToFill)
                            Dim dt As DataTable = Utils.CreateCardView(m_CurrentReport, JobStatus.m_DataTableToFill, m_dtGridColumnMap, m_CardViewRealNames)
                            m_InCardView = True
                            UltraGrid1.DataSource = dt
                            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
                            UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select
                            ' Set the colour of the column header names
                            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainColor
                            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltColor
                            UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.BackColor = System.Windows.Forms.Control.DefaultBackColor
                        Case Else
                            Utils.DecryptFields(JobStatus.m_DataTableToFill)
                            ' Bound directly to the filled table; no card conversion takes place.
                            UltraGrid1.DataSource = JobStatus.m_DataTableToFill
                            UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti
                            ' Set the colour of the column header names
                            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainColor
                            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltColor
                            ' The table view renames columns only when a non-empty map exists. The
                            ' card views pass the map to CreateCardView instead.
                            If Not m_dtGridColumnMap Is Nothing AndAlso m_dtGridColumnMap.Rows.Count > 0 Then
                                Utils.ChangeColumnNames_Grid(m_CurrentReport, m_dtGridColumnMap, UltraGrid1.DisplayLayout.Bands(0))
                            End If
                    End Select
                    '-----------------------------------------------------------------------
                    ' Changing Change History
                    '-----------------------------------------------------------------------

                Case "ClearChangeHistory"
                    ' On success the current report is run again so the grid shows the cleared
                    ' history. On failure nothing is run or shown.
                    Trace.WriteLine("frmMain.SQLCmdComplete Clear Change History -> Complete")
                    If Status.Length = 0 Then
                        ' Refresh the display m_CurrentReport
                        RunQuery(m_CurrentReport, False, True)
                    End If

                Case "ClearImportHistory"
                    ' Same refresh-on-success handling as ClearChangeHistory.
                    Trace.WriteLine("frmMain.SQLCmdComplete Clear Import History -> Complete")
                    If Status.Length = 0 Then
                        ' Refresh the display m_CurrentReport
                        RunQuery(m_CurrentReport, False, True)
                    End If

                    '-----------------------------------------------------------------------
                    ' Dummy
                    '-----------------------------------------------------------------------

                Case "Dummy"
                    ' Do nothing

                Case Else
                    ' Unrecognised references are only traced. "Dummy" is accepted above on
                    ' purpose.
                    Trace.WriteLine("frmMain.SQLCmdComplete Unknown Ref '" & Ref & "'")

            End Select
        Catch ex As Exception
            ' Catches anything raised by the handlers above, including the card and grid binding,
            ' and logs it.
            Utils.LogError("frmMain.SQLCmdComplete", ex, False)
        End Try
    End Sub


#End Region

End Class
