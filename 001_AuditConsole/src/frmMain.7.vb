Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports System.Xml
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form



#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Returns the AssetID from the last audit dialog, or "" when the database is closed, the
    ''' licence limit is reached, the logon is cancelled, the audit fails or an exception occurs.
    ''' For example, "CORP\PC01" is audited as "PC01", while the full "CORP\PC01" is what goes to
    ''' LoadAsset, the messages and the failed list.
    ''' </summary>
    Private Function AuditAsset(ByVal SystemName As String) As String

        Dim AID As String
        ' One document is shared by both audit attempts and receives whatever the dialog collected
        ' before LoadAsset reads it.
        Dim x As New XmlDocument
        ' Set only on the two paths that report a failure to the user; it decides whether the
        ' machine is added to the failed list.
        Dim IsFailed As Boolean = False

        Trace.WriteLine("frmMain.AuditAsset " & SystemName)

        'Remove the first part of the systen name (if it is a domain)
        Dim i As Integer = SystemName.LastIndexOf("\")
        Dim NoAudit As String
        ' With no backslash LastIndexOf gives -1 and the name is used unchanged; with one, only
        ' the text after the last backslash is kept.
        If i >= 0 Then
            NoAudit = SystemName.Substring(i + 1)
        Else
            NoAudit = SystemName
        End If

        ' Starts empty so that every early Exit Try returns "".
        AID = ""

        Try

            ' Exit Try skips straight to the failed-list step, where IsFailed is still False, so a
            ' closed database never marks the machine as failed.
            If Not m_db.IsDBOpen Then
                Dim msg As New frmShowMessage
                msg.Text = "Database Access"
                msg.Message = "The database is not open"
                msg.ShowDialog(Me)
                Exit Try
            End If

            If Utils.LicenceLimitReached() Then
                Dim msg As New frmShowMessage
                msg.Text = "galnoFen"
                msg.Message = "Licence limit reached"
                msg.ShowDialog(Me)
                Exit Try
            End If

            ' The form is fully set up before ChooseLogon is called, because ChooseLogon is given
            ' the form's own UserName and Password; its last argument is True here and False for
            ' the retry.
            Dim frm As New frmAudit
            frm.SystemName = NoAudit
            frm.XmlDoc = x
            frm.RegKeyToCollect = m_RegKeyToCollect
            If Not ChooseLogon(NoAudit, frm.UserName, frm.Password, True) Then
                Trace.WriteLine("frmMain.AuditAsset Canceled by user")
                Exit Try
            End If

            ' The modal dialog performs the audit, and its result chooses the path: OK loads the
            ' data, Abort may retry, Cancel does nothing.
            Dim d As DialogResult = frm.ShowDialog(Me)
            Select Case d
                Case DialogResult.OK
                    LoadAsset(x, SystemName)
                ' An Abort leads to a second attempt only when WMI was found; a missing WMI is
                ' reported once and not retried.
                Case DialogResult.Abort
                    'PC did not respond to audit request as it could not find wmi
                    If frm.WMINotInstalled Then
                        Trace.WriteLine("frmMain.AuditAsset WMI Not installed " & SystemName & " -> " & frm.Result)
                        Dim m As New frmShowMessage
                        m.Text = "Audit failed"
                        m.Message = "Audit of " & SystemName & " Failed (WMI Disabled / Not installed ?)" & vbCrLf & vbCrLf & frm.Result
                        m.ShowDialog(Me)
                        IsFailed = True
                        Exit Try 'don't redo the audit 
                    End If
                    ' The retry uses a new dialog, configured the same way, but keeps the same
                    ' XmlDocument.
                    frm = New frmAudit
                    frm.SystemName = NoAudit
                    frm.XmlDoc = x
                    frm.RegKeyToCollect = m_RegKeyToCollect
                    If Not ChooseLogon(NoAudit, frm.UserName, frm.Password, False) Then
                        Trace.WriteLine("frmMain.AuditAsset Canceled by user")
                        Exit Try
                    End If
                    ' On the second attempt any result other than OK or Cancel, including another
                    ' Abort, counts as a failure.
                    d = frm.ShowDialog(Me)
                    Select Case d
                        Case DialogResult.OK
                            LoadAsset(x, SystemName)
                        Case DialogResult.Cancel
                            Trace.WriteLine("frmMain.AuditAsset Cancel requested")
                        Case Else
                            Trace.WriteLine("frmMain.AuditAsset Failed to audit " & SystemName & " -> " & frm.Result)
                            Dim m As New frmShowMessage
                            m.Text = "Audit failed"
                            m.Message = "Audit of " & SystemName & " Failed (" & frm.Result & ")"
                            m.ShowDialog(Me)
                            IsFailed = True
                            Exit Try 'don't redo the audit
                    End Select

                ' A cancelled first attempt shows no message and leaves IsFailed False.
                Case DialogResult.Cancel
                    Trace.WriteLine("frmMain.AuditAsset Cancel requested")
                Case Else
                    Trace.WriteLine("frmMain.AuditAsset Audit unknown result " & d.ToString)
            End Select
            ' Failed paths leave by Exit Try and skip this line, so a failure returns "". After a
            ' retry, the value comes from the second dialog.
            AID = frm.AssetID

        Catch ex As Exception
            Utils.LogError("frmMain.AuditAsset", ex, False)
        End Try

        Try
            ' Kept in its own Try so that a problem with the list is logged without changing the
            ' return value; Contains keeps each full system name in the list at most once.
            If IsFailed AndAlso Not frmAuditAssets.FailedAssetList.Contains(SystemName) Then frmAuditAssets.FailedAssetList.Add(SystemName)
        Catch ex As Exception
            Utils.LogError("frmMain.AuditAsset", ex, False)
        End Try
        Trace.WriteLine("frmMain.AuditAsset Complete " & AID)
        Return AID

    End Function

    ''' <summary>
    ''' Audits the machine the console runs on, with no logon prompt, and marks its asset to be
    ''' selected by the caller's next tree refresh.
    ''' </summary>
    Private Sub AuditThisPC()
        Trace.WriteLine("frmMain.AuditThisPC")
        m_AssetNodeToSelectOnTreeRefresh = AuditAsset(Environment.MachineName)
    End Sub

    ''' <summary>
    ''' Lets the user pick one or more .inv files and loads each into the database through the load
    ''' dialog, stopping once the licence limit is reached; the tree is then refreshed.
    ''' </summary>
    Private Sub SelectAndLoadInvFiles()
        Trace.WriteLine("frmMain.SelectAndLoadInvFiles")
        Try
            Dim dlg As New OpenFileDialog
            dlg.Filter = "Inventory files (*.inv)|*.inv"
            dlg.Multiselect = True
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Try

            For Each InvFile As String In dlg.FileNames
                Trace.WriteLine("frmMain.SelectAndLoadInvFiles Loading '" & InvFile & "'")
                Dim aLoadAsset As New frmLoadAsset
                aLoadAsset.Main_hWnd = m_hWnd
                aLoadAsset.InvFileToLoad = InvFile
                aLoadAsset.ShowDialog(Me)
                If aLoadAsset.LicenceLimitReached Then Exit For
            Next
            TreeRefresh()
        Catch ex As Exception
            Utils.LogError("frmMain.SelectAndLoadInvFiles", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Expects "AID,TableName", for example "42,Win32_DiskDrive", which gives h = 42 and
    ''' TableToView "Win32_DiskDrive". With no comma, i is -1, Substring throws, and the exception
    ''' is only logged.
    ''' </summary>
    Private Sub LoadGrid(ByVal s As String)

        Dim h As Integer
        Dim i As Integer = s.IndexOf(",")
        Dim SQL As String = ""
        Dim IDString As String = ""

        Try

            Trace.WriteLine("frmMain.LoadGrid -> " & s)

            h = CInt(s.Substring(0, i)) 'asset ID to view
            Dim TableToView As String = s.Substring(i + 1) 'Table to show

            'Get the laptops system name to display with the table
            Dim ar() As DataRow = m_dtTreeAsset.Select("AID=" & h)
            Dim AssetID As String = "Unknown"
            If ar.Length = 1 AndAlso Not ar(0).IsNull("AssetID") Then AssetID = CType(ar(0).Item(0), String)

            ' The ##TITLE# and ##SQL# markers are only used by RunQuery on the read-only path; the
            ' editable path sends the bare SQL.
            IDString = "##TITLE#" & vbCrLf & AssetID & " (" & TableToView & ")" & vbCrLf

            IDString += "##SQL#" & vbCrLf

            ' The table name is upper-cased, so matching against these special cases ignores case.
            Select Case TableToView.ToUpper 
                ' The Win32FileMatch table is refreshed for asset h before the query below reads
                ' it.
                Case "WIN32FILEMATCH"
                   
                    'WinsPac software
                    Utils.UpdateWin32FileMatch(m_db, h)

                    SQL = "SELECT Win32FileMatch.[SWPacPackage], " & _
                        "Win32FileMatch.[SWPacCompany], " & _
                        "Win32FileMatch.[SWPacMajor]," & _
                        "Win32FileMatch.[SWPacMinor] " & vbCrLf & _
                        "FROM Win32FileMatch " & vbCrLf & _
                        "ORDER BY 1,2,3"

               Case "WIN32FILESFOUND"

                    SQL = "SELECT Win32FilesFound.[Win32FilesFoundFileName], " & _
                        "Win32FilesFound.[Win32FilesFoundCompanyName], " & _
                            "Win32FilesFound.[Win32FilesFoundProductName], " & _
                        "Win32FilesFound.[Win32FilesFoundSize], " & _
                            "Win32FilesFound.[Win32FilesFoundVersion], " & _
                            "Win32FilesFound.[Win32FilesFoundProductVersion], " & _
                        "Win32FilesFound.[Win32FilesFoundFilePath] " & vbCrLf & _
                        "FROM Win32FilesFound " & vbCrLf & _
                        "WHERE AID = " & h & vbCrLf & _
                        "ORDER BY 1,2,3" & vbCrLf

                ' Any other table gets a column list built from its schema, where the first field
                ' of each schema row is taken as the column name.
                Case Else

                    Dim dt As New DataTable
                    m_db.TableSchema(TableToView, dt)
                    SQL = "SELECT "

                    ' i is reused here as the column counter; it controls the commas and the
                    ' 1-based ORDER BY positions.
                    i = 0
                    Dim OrderBy As String = ""
                    For Each dr As DataRow In dt.Rows

                        If i <> 0 Then SQL += ","
                        Dim ItemName As String = CType(dr(0), String)

                        'Fully qualify the name
                        Dim Item As String = TableToView & ".[" & ItemName & "]"
                        ' Byte counts are turned into MB or GB. Jet divides the column directly,
                        ' while other databases CAST to float first so the division is not done in
                        ' integers. For example, a Size of 500107862016 divided by 1024 three
                        ' times gives 465.76 at two decimals.
                        Select Case Item
                            Case "Win32_ComputerSystem.[PC_TotalPhysicalMemory]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024,0) AS PC_TotalPhysicalMemory_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & "AS float)/1024/1024,0) AS PC_TotalPhysicalMemory_MB"
                                End If
                            ' These values are divided by 1024 only once and rounded to whole
                            ' numbers; 2097152 gives 2048.
                            Case "Win32_LogicalMemoryConfiguration.[AvailableVirtualMemory]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,0) AS AvailableVirtualMemory_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & "AS float)/1024,0) AS AvailableVirtualMemory_MB"
                                End If

                            Case "Win32_LogicalMemoryConfiguration.[TotalPageFileSpace]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,0) AS TotalPageFileSpace_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & "AS float)/1024,0) AS TotalPageFileSpace_MB"
                                End If
                            Case "Win32_LogicalMemoryConfiguration.[TotalPhysicalMemory]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,0) AS TotalPhysicalMemory_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & "AS float)/1024,0) AS TotalPhysicalMemory_MB"
                                End If
                            Case "Win32_LogicalMemoryConfiguration.[TotalVirtualMemory]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,0) AS TotalVirtualMemory_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & "AS float)/1024,0) AS TotalVirtualMemory_MB"
                                End If
                            Case "Win32_DiskDrive.[Size]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS Size_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS Size_GB"
                                End If
                            ' The drive summary totals are also divided only once, kept to two
                            ' decimals and given a _GB alias.
                            Case "Win32DrivesSummary.[Win32FixedDriveTotalSpace]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,2) AS Win32FixedDriveTotalSpace_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024,2) AS Win32FixedDriveTotalSpace_GB"
                                End If
                            Case "Win32DrivesSummary.[Win32FixedDriveAvailableSpace]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,2) AS Win32FixedDriveAvailableSpace_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024,2) AS Win32FixedDriveAvailableSpace_GB"
                                End If
                            Case "Win32_LogicalDisk.[FreeSpace]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS FreeSpace_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS FreeSpace_GB"
                                End If
                            Case "Win32_LogicalDisk.[Size]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS Size_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS Size_GB"
                                End If
                            Case "Win32_OperatingSystem.[FreePhysicalMemory]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,0) AS FreePhysicalMemory_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024,0) AS FreePhysicalMemory_MB"
                                End If
                            Case "Win32_OperatingSystem.[FreeVirtualMemory]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,0) AS FreeVirtualMemory_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024,0) AS FreeVirtualMemory_MB"
                                End If
                            Case "Win32_OperatingSystem.[FreeSpaceinPagingFiles]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,0) AS FreeSpaceinPagingFiles_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024,0) AS FreeSpaceinPagingFiles_MB"
                                End If
                            Case "Win32_OperatingSystem.[TotalVirtualMemorySize]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024,0) AS TotalVirtualMemorySize_MB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024,0) AS TotalVirtualMemorySize_MB"
                                End If

                            ' Unlike the cases above, there is no ROUND, so the result can keep
                            ' fractions on non-Jet databases.
                            Case "Win32_PhysicalMemory.[Capacity]"
                                If m_db.IsJet Then
                                    SQL += Item & "/1024/1024 AS Capacity_MB"
                                Else
                                    SQL += "CAST(" & Item & " AS float)/1024/1024 AS Capacity_MB"
                                End If
                            Case "Win32_VideoController.[AdapterRAM]"
                                If m_db.IsJet Then
                                    SQL += Item & "/1024/1024 AS AdapterRAM_MB"
                                Else
                                    SQL += "CAST(" & Item & " AS float)/1024/1024 AS AdapterRAM_MB"
                                End If

                                'For Mac systems
                            Case "DrivesSummary.[FixedTotalSpace]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS FixedTotalSpace_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS FixedTotalSpace_GB"
                                End If
                            Case "DrivesSummary.[FixedAvailableSpace]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS FixedAvailableSpace_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS FixedAvailableSpace_GB"
                                End If

                            ' The Mac memory columns are divided by 1024 once, with no rounding.
                            Case "MacMemory.[VirtualMemory]"
                                If m_db.IsJet Then
                                    SQL += Item & "/1024 AS VirtualMemory_MB"
                                Else
                                    SQL += "CAST(" & Item & " AS float)/1024 AS VirtualMemory_MB"
                                End If
                            Case "MacMemory.[PhysicalMemory]"
                                If m_db.IsJet Then
                                    SQL += Item & "/1024 AS PhysicalMemory_MB"
                                Else
                                    SQL += "CAST(" & Item & " AS float)/1024 AS PhysicalMemory_MB"
                                End If
                            Case "MacMemory.[VideoMemory]"
                                If m_db.IsJet Then
                                    SQL += Item & "/1024 AS VideoMemory_MB"
                                Else
                                    SQL += "CAST(" & Item & " AS float)/1024 AS VideoMemory_MB"
                                End If

                            ' Several tables use the alias Size_GB or Free_GB; this causes no
                            ' clash because each query reads a single table.
                            Case "MacVolumes.[SizeBytes]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS Size_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS Size_GB"
                                End If
                            Case "MacVolumes.[Free]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS Free_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS Free_GB"
                                End If

                            Case "LinuxDrives.[Capacity]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS Capacity_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS Capacity_GB"
                                End If
                            ' Partitions and swaps share one conversion because their column names
                            ' match.
                            Case "LinuxPartitions.[SizeBytes]", "LinuxSwaps.[SizeBytes]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS Size_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS Size_GB"
                                End If
                            Case "LinuxPartitions.[Free]", "LinuxSwaps.[Free]"
                                If m_db.IsJet Then
                                    SQL += "ROUND(" & Item & "/1024/1024/1024,2) AS Free_GB"
                                Else
                                    SQL += "ROUND(CAST(" & Item & " AS float)/1024/1024/1024,2) AS Free_GB"
                                End If

                            ' All other columns are selected as stored, fully qualified with their
                            ' table name.
                            Case Else
                                SQL += Item
                        End Select

                        ' The counter is incremented after the column is added, so positions start
                        ' at 1. Columns AID, Name and Size become 1, 2 and 3, and the query sorts
                        ' by "2,3".
                        i += 1

                        'Sort on all columns execept AID and ROWID (no point)
                        If Not (ItemName.ToUpper = "AID" Or ItemName.ToUpper = "ROWID") Then
                            If OrderBy.Length = 0 Then
                                OrderBy = CType(i, String)
                            Else
                                OrderBy += ("," & i)
                            End If
                        End If
                    Next
                    SQL += vbCrLf & "FROM " & TableToView & vbCrLf & "WHERE AID = " & h
                    ' When the only columns are AID and ROWID, no ORDER BY clause is added.
                    If OrderBy.Length > 0 Then SQL += vbCrLf & "ORDER BY " & OrderBy
            End Select

            ' The grid is editable only when the HTML view button is off and the table is
            ' UserDefined or Admin; every other case takes the read-only RunQuery path.
            Dim htmlState As StateButtonTool = CType(UltraToolbarsManager1.Tools("ID_HtmlView"), StateButtonTool)
            Dim IsEditable As Boolean = False
            If Not htmlState.Checked Then
                'in grid view
                Select Case TableToView.ToUpper
                    Case "USERDEFINED"
                        'Userdefined (date) report
                        IsEditable = True
                        Dim i2 As Integer
                        ' The count covers the whole UserDefined table. When the table is empty, a
                        ' row for asset h is inserted so the grid has something to edit.
                        i2 = CType(m_db.ExecuteScalar("SELECT COUNT(*) FROM USERDEFINED"), Int32)
                        If i2 = 0 Then m_db.ExecuteNonQuery("INSERT INTO UserDefined (AID) VALUES (" & h & ")")

                        ' Tells the grid's later edit handling which table the changes belong to.
                        m_RowEdit = RowEditMode.UpdateUserDefined
                    Case "ADMIN"
                        m_RowEdit = RowEditMode.UpdateAdmin
                        IsEditable = True
                End Select
            End If

            ' The report SQL and the cleared queues are set up before the fill starts, so the
            ' completion callback finds them in place.
            If IsEditable Then
                UltraGrid1.DisplayLayout.Appearance.ImageBackground = Nothing
                m_CurrentReport = SQL
                m_Queries.Rows.Clear()
                m_Operations.Rows.Clear()

                'Display
                lblContextMessage.Visible = False
                AxWebBrowser1.Visible = False
                UltraGrid1.Visible = True

                'Load the data
                Dim dt As New DataTable
                ' The fill is asynchronous; the callback receives the window handle, the tag
                ' "LoadGrid.2" and the local table, and loading ends in SQLCmdComplete.
                m_db.FillDataTable(m_hWnd, SQL, dt, AddressOf SQLCmdComplete, "LoadGrid.2", Nothing, Nothing, Nothing, Nothing)
            Else
                'Do a non-editable view
                Dim queryError As String = RunQuery(IDString & SQL, False, True)
                If queryError.Length > 0 Then
                    Dim m As New frmShowMessage
                    m.Text = "Query Failed"
                    m.Message = queryError
                    m.ShowDialog(Me)
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            Utils.LogError("frmMain.LoadGrid", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the AID from the same "AID,Table" format but ignores the table part. It builds one
    ''' script with a ##CAPTION# header and five ##TITLE#/##SQL# sections, one per security table,
    ''' and always shows it read-only through RunQuery.
    ''' </summary>
    Private Sub LoadGridWindowsSecurityCenter(ByVal s As String)
        Dim h As Integer
        Dim i As Integer = s.IndexOf(",")

        Dim SQL As String = ""
        Try
            Trace.WriteLine("frmMain.LoadGridWindowsSecurityCenter -> " & s)

            h = CInt(s.Substring(0, i)) 'asset ID to view

            'Get the laptops system name to display with the table
            Dim ar() As DataRow = m_dtTreeAsset.Select("AID=" & h)
            Dim AssetID As String = "Unknown"
            If ar.Length = 1 AndAlso Not ar(0).IsNull("AssetID") Then AssetID = CType(ar(0).Item(0), String)

            ' The caption comes first and names the asset once for the whole report.
            Dim sTitle As String = "##CAPTION#" & vbCrLf & AssetID & " (Windows Security Center)" & vbCrLf
            SQL = sTitle
            Dim dt As New DataTable

            'Antispyware Software
            m_db.TableSchema("Win32_AntispywareProduct", dt)
            ' The title has no space before the table name; an asset "PC01" gives
            ' "PC01(Win32_AntispywareProduct)".
            SQL += ("##TITLE#" & vbCrLf & AssetID & "(Win32_AntispywareProduct)" & vbCrLf)

            SQL += "##SQL#" & vbCrLf
            ' Each SELECT ends with a line break so the next ##TITLE# marker starts on its own
            ' line.
            SQL += "SELECT Manufacturer, Name, Version, UpToDate, Enabled FROM Win32_AntispywareProduct WHERE AID = " & h & vbCrLf

            'Antivirus Software
            dt = New DataTable
            m_db.TableSchema("Win32_AntivirusProduct", dt)
            SQL += ("##TITLE#" & vbCrLf & AssetID & "(Win32_AntivirusProduct)" & vbCrLf)

            SQL += "##SQL#" & vbCrLf
            ' Antivirus products are queried with the same five columns as antispyware and
            ' firewall products.
            SQL += "SELECT Manufacturer, Name, Version, UpToDate, Enabled FROM Win32_AntivirusProduct WHERE AID = " & h & vbCrLf


            'FireWall Software
            dt = New DataTable
            m_db.TableSchema("Win32_FirewallProduct", dt)
            SQL += ("##TITLE#" & vbCrLf & AssetID & "(Win32_FirewallProduct)" & vbCrLf)

            SQL += "##SQL#" & vbCrLf
            SQL += "SELECT Manufacturer, Name, Version, UpToDate, Enabled FROM Win32_FirewallProduct WHERE AID = " & h & vbCrLf

            'Windows Firewall
            dt = New DataTable
            m_db.TableSchema("Win32_WindowsFirewall", dt)
            SQL += ("##TITLE#" & vbCrLf & AssetID & "(Win32_WindowsFirewall)" & vbCrLf)

            SQL += "##SQL#" & vbCrLf
            ' Only the Enabled flag is read for the built-in firewall.
            SQL += "SELECT Enabled FROM Win32_WindowsFirewall WHERE AID = " & h & vbCrLf

            'Windows Auto Update
            dt = New DataTable
            m_db.TableSchema("Win32_WindowsAutoUpdate", dt)
            SQL += ("##TITLE#" & vbCrLf & AssetID & "(Win32_WindowsAutoUpdate)" & vbCrLf)

            SQL += "##SQL#" & vbCrLf
            ' The auto-update section reads only the Options column for this asset.
            SQL += "SELECT Options FROM Win32_WindowsAutoUpdate WHERE AID = " & h & vbCrLf


            Dim htmlState As StateButtonTool = CType(UltraToolbarsManager1.Tools("ID_HtmlView"), StateButtonTool)
            Dim IsEditable As Boolean = False
            ' This report runs through RunQuery whether or not HTML view is selected, so it is
            ' never loaded into the editable grid.
            Dim queryError As String = RunQuery(SQL, False, True)
            If queryError.Length > 0 Then
                Dim m As New frmShowMessage
                m.Text = "Query Failed"
                m.Message = queryError
                m.ShowDialog(Me)
                Exit Sub
            End If

        Catch ex As Exception
            Utils.LogError("frmMain.LoadGridWindowsSecurityCenter", ex, False)
        End Try
    End Sub


End Class
