Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Configuration.Install
Imports System.Management
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinStatusBar

Partial Public Class frmAdvanced
    Inherits System.Windows.Forms.Form

#Region "Save and Load User Settings"

    '*******************************************************************************
    'Procedure:     SaveUserSettings
    'Description:   Save the agent properites.
    'Parameters:    none
    'Returns:       
    'Created:       9/29/05
    '*******************************************************************************
    Private Sub SaveUserSettings()

        ' Writes every control on the dialog back into UserSettings. The two grids and three list
        ' boxes are turned into one delimited string each: grid rows end in ";" and list items end
        ' in ",". Two grid rows "a.ini" and "b.dll" therefore save as "a.ini;b.dll;".
        ' LoadUserSettings splits on the same characters and skips empty pieces, so the trailing
        ' separator costs nothing on reload.
        Dim strTemp As String = ""
        Dim row As DataRow
        ' Only column 0 of the track table is read, because LoadUserSettings builds it with that
        ' single column.
        For Each row In m_dtTrack.Rows
            strTemp = strTemp & CType(row.Item(0), String) & ";"
        Next row
        UserSettings.Agent_TrackFile = strTemp

        strTemp = ""
        ' The capture table is walked three times, once per column, so the three saved strings
        ' stay parallel. The n-th entry of each string belongs to the same row. LoadUserSettings
        ' relies on this when it reads them back by one shared index.
        For Each row In m_dtCapture.Rows
            strTemp = strTemp & CType(row.Item(0), String) & ";"
        Next row
        UserSettings.Agent_CaptureFile = strTemp
        strTemp = ""
        ' Column 1 holds the capture type as the text of its integer value, written there by
        ' LoadUserSettings.
        For Each row In m_dtCapture.Rows
            strTemp = strTemp & CType(row.Item(1), String) & ";"
        Next row
        UserSettings.Agent_CaptureType = strTemp
        strTemp = ""
        For Each row In m_dtCapture.Rows
            strTemp = strTemp & CType(row.Item(2), String) & ";"
        Next row
        UserSettings.Agent_CaptureLoc = strTemp

        UserSettings.Agent_LogFilePath = txtLogFilePath.Text
        UserSettings.Agent_GenerateLog = chkGenerateLog.Checked
        ' CInt converts the text boxes to numbers. Non-numeric text makes it raise, and this
        ' procedure has no handler of its own, so the exception goes to the caller.
        UserSettings.Agent_RetryAttempts = CInt(txtRetryAttempts.Text)
        UserSettings.Agent_RetryTimeOut = CInt(txtTimeout.Text)

        ' The available and selected extension lists and the exclusion list are saved with ","
        ' rather than ";". LoadUserSettings splits them on that character.
        strTemp = ""
        Dim s As String
        For Each s In lstFileExtAvail.Items
            strTemp = strTemp & s & ","
        Next s
        UserSettings.Agent_ExtAvailable = strTemp

        strTemp = ""
        For Each s In lstFileExtSelected.Items
            strTemp = strTemp & s & ","
        Next s
        UserSettings.Agent_ExtSelected = strTemp

        strTemp = ""
        For Each s In lstExcludedFiles.Items
            strTemp = strTemp & s & ","
        Next s
        UserSettings.Agent_ExcludedFolderAndFiles = strTemp

        UserSettings.Agent_FilePath = chkFilePath.Checked
        UserSettings.Agent_FileSize = chkFileSize.Checked
        UserSettings.Agent_MagicNumber = chkMagicNumber.Checked
        UserSettings.Agent_FileVersion = chkFileVersion.Checked
        UserSettings.Agent_CompanyName = chkCompanyName.Checked
        UserSettings.Agent_InternalName = chkInternalName.Checked
        UserSettings.Agent_OriginalFileName = chkOriginalFileName.Checked
        UserSettings.Agent_ProductVersion = chkProductVersion.Checked
        UserSettings.Agent_ProductName = chkProductName.Checked
        UserSettings.Agent_LanguageID = chkLanguageID.Checked
        UserSettings.Agent_CodePage = chkCodePage.Checked
        UserSettings.Agent_LastWriteTime = chkLastWriteTime.Checked
        UserSettings.Agent_LastAccessTime = chkLastAccessTime.Checked
        UserSettings.Agent_CreateTime = chkCreateTime.Checked
        UserSettings.Agent_EXEType = chkEXEType.Checked
        UserSettings.Agent_Description = chkDescription.Checked
        UserSettings.Agent_UseWMI = chkUseWMI.Checked
        UserSettings.Agent_UseNonWMI = chkUseNonWMI.Checked
        UserSettings.Agent_SpecifyIniPath = chkSpecifyIniPath.Checked
        UserSettings.Agent_IniFilePath = txtIniFilePath.Text

        ' The identity type comes from the radio buttons. If neither the computer-name nor the
        ' node-address button is checked, the unique-number type is stored.
        Dim eIDType As Agent.IDType
        If rbtnUseComputerName.Checked = True Then
            eIDType = Agent.IDType.UseComputerName
        ElseIf rbtnUseNodeAddr.Checked = True Then
            eIDType = Agent.IDType.UseNodeAddress
        Else
            eIDType = Agent.IDType.UniqueNumber
        End If
        UserSettings.Agent_DefaultIDType = eIDType

        UserSettings.Agent_ActivateAssetIDReset = chkActivateAssetIDReset.Checked

        'MDM 2.0 Sprint 5 - Collect Remote Registry Keys Data
        UserSettings.Agent_CollectRemoteRegKeys = chkCollectRemoteAuditRegistryKeysData.Checked
        'MDM

    End Sub


    '*******************************************************************************
    'Procedure:     LoadUserSettings
    'Description:   Load the agent properites.
    'Parameters:    none
    'Returns:       
    'Created:       10/30/05
    '*******************************************************************************
    Private Sub LoadUserSettings()

        ' Fills the controls from UserSettings and rebuilds the track and capture tables that
        ' SaveUserSettings later reads. It runs again after a reset, so every table and list is
        ' created or cleared here first.
        txtLogFilePath.Text = UserSettings.Agent_LogFilePath
        ' The box follows the setting, so a false setting clears it.
        chkGenerateLog.Checked = UserSettings.Agent_GenerateLog
        txtRetryAttempts.Text = CStr(UserSettings.Agent_RetryAttempts)
        txtTimeout.Text = CStr(UserSettings.Agent_RetryTimeOut)
        ' The track and capture editors are enabled here only when m_FullFileScan is set. Nothing
        ' in this procedure disables them.
        If m_FullFileScan Then
            txtTrackFiles.Enabled = True
            TrackGrid.Enabled = True
            txtCaptureFiles.Enabled = True
            CaptureGrid.Enabled = True
        End If

        Dim eCapType As Agent.FileCaptureTypes

        Dim rowTemp As DataRow
        Dim arrTemp(), arrExt(), arrCapFile(), arrCapType(), arrCapLoc() As String
        Dim strTemp As String
        Dim strCapFile, strCapType, strCapLoc As String

        ' A new table replaces m_dtTrack on every load. The Finally block binds the grid to it
        ' even if filling fails part way, so the grid never points at the old table.
        m_dtTrack = New DataTable("Files To Track")
        Try
            m_dtTrack.Columns.Add("TrackFiles", Type.GetType("System.String"))
            ' "a.ini;b.dll;" splits into "a.ini", "b.dll" and an empty piece. The length check
            ' drops the empty piece, so two rows are added.
            arrTemp = (UserSettings.Agent_TrackFile).Split(";"c)
            For Each strTemp In arrTemp
                If strTemp.Length > 0 Then
                    rowTemp = m_dtTrack.NewRow
                    rowTemp.Item(0) = strTemp
                    m_dtTrack.Rows.Add(rowTemp)
                End If
                ' The table is limited to eight rows. Entries past the eighth are dropped and are
                ' not written back on the next save.
                If m_dtTrack.Rows.Count >= cMAXFILESTOTRACK Then Exit For
            Next strTemp
        Catch ex As Exception
            LogError("frmAdvanced.LoadUserSettings", ex, False)
        Finally
            TrackGrid.DataSource = m_dtTrack
        End Try

        TrackGrid.DisplayLayout.Bands(0).Columns(0).Width = 500
        TrackGrid.DisplayLayout.Bands(0).ColHeadersVisible = False
        TrackGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1

        ' The capture table has three string columns, for the file, the capture type and the
        ' location. They match the three strings SaveUserSettings writes.
        m_dtCapture = New DataTable("Files To Capture")
        Try
            m_dtCapture.Columns.Add("CaptureFiles", Type.GetType("System.String"))
            m_dtCapture.Columns.Add("CaptureType", Type.GetType("System.String"))
            m_dtCapture.Columns.Add("CaptureLoc", Type.GetType("System.String"))


            arrCapFile = (UserSettings.Agent_CaptureFile).Split(";"c)
            arrCapType = (UserSettings.Agent_CaptureType).Split(";"c)
            arrCapLoc = (UserSettings.Agent_CaptureLoc).Split(";"c)

            ' j counts every split piece, empty ones included. This keeps it on the same position
            ' in the type and location arrays as the current file entry.
            Dim j As Integer = 0
            For Each strCapFile In arrCapFile
                If strCapFile.Length > 0 Then
                    rowTemp = m_dtCapture.NewRow
                    rowTemp.Item(0) = strCapFile

                    strCapType = ""
                    strCapLoc = ""
                    eCapType = Agent.FileCaptureTypes.Root
                    ' A missing or non-numeric type entry raises here and is ignored, leaving the
                    ' location empty. The Select below then settles the type.
                    Try
                        eCapType = CInt(arrCapType(j))
                        strCapLoc = arrCapLoc(j)
                    Catch exType As Exception
                    End Try
                    ' Root and Path rows keep no location, and only Location rows keep the stored
                    ' one. Any other value becomes Root with an empty location, so every row has a
                    ' known type.
                    Select Case eCapType
                        Case Agent.FileCaptureTypes.Root
                            strCapLoc = ""
                        Case Agent.FileCaptureTypes.Path
                            strCapLoc = ""
                        Case Agent.FileCaptureTypes.Location
                        Case Else
                            eCapType = Agent.FileCaptureTypes.Root
                            strCapLoc = ""
                    End Select

                    ' The type goes into the string column as the text of its integer.
                    ' SaveUserSettings saves that text and this procedure reads it back with CInt.
                    rowTemp.Item(1) = CInt(eCapType)
                    rowTemp.Item(2) = strCapLoc

                    m_dtCapture.Rows.Add(rowTemp)
                End If
                ' This is the same eight-row limit as the track table. The check runs before j
                ' moves on, so it ends the loop right after the eighth row is added.
                If m_dtCapture.Rows.Count >= cMAXFILESTOCAPTURE Then Exit For
                j = j + 1
            Next strCapFile
        Catch ex As Exception
            LogError("frmAdvanced.LoadUserSettings", ex, False)
        Finally
            CaptureGrid.DataSource = m_dtCapture
        End Try

        CaptureGrid.DisplayLayout.Bands(0).Columns(0).Width = 500
        CaptureGrid.DisplayLayout.Bands(0).ColHeadersVisible = False
        CaptureGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1

        ' Both extension lists are cleared before refilling, so a reload after a reset does not
        ' add duplicates. An error leaves the lists filled as far as they got, and nothing is
        ' logged.
        Try
            lstFileExtSelected.Items.Clear()
            lstFileExtAvail.Items.Clear()

            arrExt = (UserSettings.Agent_ExtSelected).Split(","c)
            arrTemp = (UserSettings.Agent_ExtAvailable).Split(","c)

            For Each strTemp In arrExt
                If strTemp.Length > 0 Then
                    lstFileExtSelected.Items.Add(strTemp)
                End If
            Next strTemp
            ' Remove-all is enabled only when something is selected, and add-all only when
            ' something is available.
            btnRemoveAllExt.Enabled = (lstFileExtSelected.Items.Count > 0)
            For Each strTemp In arrTemp
                If strTemp.Length > 0 Then
                    lstFileExtAvail.Items.Add(strTemp)
                End If
            Next strTemp
            btnAddAllExt.Enabled = (lstFileExtAvail.Items.Count > 0)
        Catch ex As Exception
        End Try

        Try
            lstExcludedFiles.Items.Clear()

            arrTemp = (UserSettings.Agent_ExcludedFolderAndFiles).Split(","c)
            For Each strTemp In arrTemp
                If strTemp.Length > 0 Then
                    ' Unlike the extension lists, the exclusion list skips duplicates.
                    ' "C:\Temp,C:\Temp," therefore gives a single item.
                    If (lstExcludedFiles.Items.Contains(strTemp)) = False Then
                        lstExcludedFiles.Items.Add(strTemp)
                    End If
                End If
            Next strTemp
            btnRemoveAllExcluded.Enabled = (lstExcludedFiles.Items.Count > 0)
        Catch ex As Exception
        End Try

        chkFilePath.Checked = UserSettings.Agent_FilePath
        chkFileSize.Checked = UserSettings.Agent_FileSize
        chkMagicNumber.Checked = UserSettings.Agent_MagicNumber
        chkFileVersion.Checked = UserSettings.Agent_FileVersion
        chkCompanyName.Checked = UserSettings.Agent_CompanyName
        chkInternalName.Checked = UserSettings.Agent_InternalName
        chkOriginalFileName.Checked = UserSettings.Agent_OriginalFileName
        chkProductVersion.Checked = UserSettings.Agent_ProductVersion
        chkProductName.Checked = UserSettings.Agent_ProductName
        chkLanguageID.Checked = UserSettings.Agent_LanguageID
        chkCodePage.Checked = UserSettings.Agent_CodePage
        chkLastWriteTime.Checked = UserSettings.Agent_LastWriteTime
        chkLastAccessTime.Checked = UserSettings.Agent_LastAccessTime
        chkCreateTime.Checked = UserSettings.Agent_CreateTime
        chkEXEType.Checked = UserSettings.Agent_EXEType
        chkDescription.Checked = UserSettings.Agent_Description
        chkUseWMI.Checked = UserSettings.Agent_UseWMI
        chkUseNonWMI.Checked = UserSettings.Agent_UseNonWMI
        chkSpecifyIniPath.Checked = UserSettings.Agent_SpecifyIniPath
        txtIniFilePath.Text = UserSettings.Agent_IniFilePath

        ' Node address and unique number select their own buttons. Any other stored value selects
        ' the computer-name button.
        Select Case UserSettings.Agent_DefaultIDType
            Case Agent.IDType.UseNodeAddress
                rbtnUseNodeAddr.Checked = True
            Case Agent.IDType.UniqueNumber
                rbtnUseUniqueNum.Checked = True
            Case Else
                rbtnUseComputerName.Checked = True
        End Select
        chkActivateAssetIDReset.Checked = UserSettings.Agent_ActivateAssetIDReset

    End Sub


#End Region

#Region "Handler Routines"

    '*******************************************************************************
    'Procedure:     btnResetAgentConfig_Click
    'Description:   
    'Parameters:    
    'Returns:       
    'Created:       12/12/05
    '*******************************************************************************
    Private Sub btnResetAgentConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetAgentConfig.Click
        Trace.WriteLine("frmAdvanced.btnResetAgentConfig_Click")
        Try
            ' ResetToDefault receives the form's two questionnaire tables. The asset-ID reset flag
            ' is then cleared.
            Dim m_AgentProfile As New AgentProfile
            m_AgentProfile.ResetToDefault(m_dtQuestionnaireChanged, m_dtQuestionnaireDropDownChanged)
            UserSettings.Agent_ActivateAssetIDReset = False
            ' LoadUserSettings runs after the reset, so the controls show whatever UserSettings
            ' holds once the reset is done.
            LoadUserSettings()
        Catch ex As Exception
            LogError("frmAdvanced.btnResetAgentConfig_Click", ex, False)
        End Try
    End Sub


    '*******************************************************************************
    'Procedure:     btnHelp_Click
    'Description:   
    'Parameters:    
    'Returns:       
    'Created:       01/04/05
    '*******************************************************************************
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine("frmAdvanced.btnHelp_Click")
        Try
            ' Help.ShowHelp opens the help file named in UserSettings, with this form as parent.
            ' Any failure is logged and the dialog stays open.
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            LogError("frmAdvanced.btnHelp_Click", ex, False)
        End Try

    End Sub


    '*******************************************************************************
    'Procedure:     frmAdvanced_KeyDown
    'Description:   
    'Parameters:    
    'Returns:       
    'Created:       06/20/05
    '*******************************************************************************
    Private Sub frmAdvanced_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 on the form opens the same help file as the Help button.
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError("frmAdvanced.frmAdvanced_KeyDown", ex, False)
            End Try
        End If

    End Sub


#End Region

    'MDM 2.0 Sprint 5 - Collect Remote Registry Keys Data
    Private Sub LoadRemoteAuditRegistryKeySettings()
        ' Sets up the remote registry key grid: it binds dtRegKeys, limits column 0 to five
        ' registry hive names, sets the widths and hides column 3. It then sets the OK and
        ' add/delete buttons from the grid's contents.
        Try
            chkCollectRemoteAuditRegistryKeysData.Checked = UserSettings.Agent_CollectRemoteRegKeys
            ugdRemoteAuditRegistryKeys.Enabled = chkCollectRemoteAuditRegistryKeysData.Checked
            btnAddRemoteRegKey.Enabled = chkCollectRemoteAuditRegistryKeysData.Checked
            btnDeleteRemoteRegKey.Enabled = chkCollectRemoteAuditRegistryKeysData.Checked

            ' The grid is bound to dtRegKeys, so adding and deleting rows in that table is what
            ' changes the grid.
            ugdRemoteAuditRegistryKeys.DataSource = dtRegKeys

            'Cell Drop Down List
            Dim dvTempList As Infragistics.Win.ValueList
            ' The drop-down items are the RegistryHive enum names, such as "LocalMachine". Column
            ' 0 can hold only these names, and the add handler uses the same name as its default.
            dvTempList = ugdRemoteAuditRegistryKeys.DisplayLayout.ValueLists.Add("VL1")
            dvTempList.ValueListItems.Add(Microsoft.Win32.RegistryHive.ClassesRoot.ToString)
            dvTempList.ValueListItems.Add(Microsoft.Win32.RegistryHive.CurrentConfig.ToString)
            dvTempList.ValueListItems.Add(Microsoft.Win32.RegistryHive.CurrentUser.ToString)
            dvTempList.ValueListItems.Add(Microsoft.Win32.RegistryHive.LocalMachine.ToString)
            dvTempList.ValueListItems.Add(Microsoft.Win32.RegistryHive.Users.ToString)

            ' The DropDownList style only allows choosing from the list, not typing free text.
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(0).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(0).ValueList = dvTempList

            'Cell Alignment
            ugdRemoteAuditRegistryKeys.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
            ugdRemoteAuditRegistryKeys.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
            ugdRemoteAuditRegistryKeys.DisplayLayout.Appearances.Add("Format1")

            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands(0).Columns(0).Layout.Override.CellAppearance = ugdRemoteAuditRegistryKeys.DisplayLayout.Appearances("Format1")
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(0).Width = 100
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(1).Width = 300
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(2).Width = 150
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(3).Width = 70
            ' Column 3 is hidden but still part of each row. The add handler puts -1 there, and
            ' AllFieldsHaveValues checks its text along with the visible cells.
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(3).Hidden = True

            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(0).CellAppearance.TextHAlign = HAlign.Left
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(1).CellAppearance.TextHAlign = HAlign.Left
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands.Item(0).Columns.Item(2).CellAppearance.TextHAlign = HAlign.Left

            'Cell Selection
            ugdRemoteAuditRegistryKeys.DisplayLayout.Override.MaxSelectedCells = 1
            ugdRemoteAuditRegistryKeys.DisplayLayout.Override.MaxSelectedRows = 1

            'Column Moving
            ugdRemoteAuditRegistryKeys.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
            ugdRemoteAuditRegistryKeys.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed

            'Disable column headers
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands(0).Columns(0).Header.Enabled = False
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands(0).Columns(1).Header.Enabled = False
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands(0).Columns(2).Header.Enabled = False
            ugdRemoteAuditRegistryKeys.DisplayLayout.Bands(0).Columns(3).Header.Enabled = False

            ' OK is enabled only when every cell in the grid has text. UpdateAddDelete runs last,
            ' so its rules, not the checkbox-based lines above, decide the final state of the add
            ' and delete buttons.
            btnOK.Enabled = AllFieldsHaveValues()
            UpdateAddDelete()

        Catch ex As Exception
            LogError("frmAdvanced.LoadRemoteAuditRegistryKeySettings", ex, False)
        End Try
    End Sub

    '*******************************************************************************
    'Procedure: btnAddRemoteRegKey_Click
    'Description: Add the Remote Registry Keys entry row
    'Parameters: 
    'Returns:
    'Created: 01/10/2007 MDM 2.0 - Sprint 5
    '*******************************************************************************
    Private Sub btnAddRemoteRegKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddRemoteRegKey.Click
        Try
            Trace.WriteLine("frmAdvanced.btnAddRemoteRegKey_Click")

            Dim newRow As DataRow
            ' The new row defaults the hive to LocalMachine and leaves the two text columns empty.
            ' Right after adding, AllFieldsHaveValues returns False and OK stays disabled until
            ' both are filled.
            newRow = dtRegKeys.NewRow

            newRow.Item(0) = Microsoft.Win32.RegistryHive.LocalMachine.ToString
            newRow.Item(1) = ""
            newRow.Item(2) = ""
            newRow.Item(3) = -1

            dtRegKeys.Rows.Add(newRow)

            Me.ugdRemoteAuditRegistryKeys.Selected.Rows.Clear()
            ' The last grid row is taken as the new one. Its second cell is made active and edit
            ' mode starts, so the user can type the key straight away.
            Me.ugdRemoteAuditRegistryKeys.ActiveCell = ugdRemoteAuditRegistryKeys.Rows(ugdRemoteAuditRegistryKeys.Rows.Count - 1).Cells(1)
            Me.ugdRemoteAuditRegistryKeys.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)


            btnOK.Enabled = AllFieldsHaveValues()

        Catch ex As Exception
            LogError("frmAdvanced.btnAddRemoteRegKey_Click", ex, False)
        End Try
    End Sub

    '*******************************************************************************
    'Procedure: btnDeleteRemoteRegKey_Click
    'Description: Delete the Remote Registry Keys entry row
    'Parameters: 
    'Returns:
    'Created: 01/10/2007 MDM 2.0 - Sprint 5
    '*******************************************************************************
    Private Sub btnDeleteRemoteRegKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteRemoteRegKey.Click
        Dim selkey As Integer
        Try
            Trace.WriteLine("frmAdvanced.btnDeleteRemoteRegKey_Click")

            ' The grid's active row index is used as a position in dtRegKeys.Rows. With no active
            ' row, reading Index raises and the catch below logs it.
            selkey = ugdRemoteAuditRegistryKeys.ActiveRow.Index
            If selkey >= 0 Then
                ' DataRow.Delete marks the row as deleted. A row added since the last
                ' AcceptChanges is removed from the table at once.
                dtRegKeys.Rows(selkey).Delete()
            End If

            ' DoEvents processes pending window messages before the button state and cell values
            ' are read again.
            System.Windows.Forms.Application.DoEvents()
            UpdateAddDelete()

            ' Deleting the last row with an empty cell can enable OK again.
            btnOK.Enabled = AllFieldsHaveValues()

        Catch ex As Exception
            LogError("frmAdvanced.btnDeleteRemoteRegKey_Click", ex, False)
        End Try
    End Sub

    '*******************************************************************************
    'Procedure: AllFieldsHaveValues
    'Description: Check to see that all cells in the Regstry Key grid contain a value
    'Parameters: 
    'Returns:
    'Created: 01/25/2007 MDM 2.0 - Sprint 5
    '*******************************************************************************
    Private Function AllFieldsHaveValues() As Boolean
        Try
            Dim uRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            Dim uCell As Infragistics.Win.UltraWinGrid.UltraGridCell
            Dim bEmptyCellFound As Boolean
            ' Returns True only when every cell in every grid row has non-empty text. An empty
            ' grid returns True.
            bEmptyCellFound = False

            ' All cells are checked, the hidden column 3 included. Its -1 from the add handler
            ' shows as "-1", so it never counts as empty.
            For Each uRow In ugdRemoteAuditRegistryKeys.Rows
                For Each uCell In uRow.Cells
                    #If Debug Then
                    Trace.WriteLine("frmAdvanced.AllFieldsHaveValues CellValue:" & uCell.Text)
                    #End If
                    ' Exit Function returns the Boolean default, False, as soon as one empty cell
                    ' is found. The rest of the grid is not checked.
                    If uCell.Text.Length = 0 Then
                        Exit Function
                    End If
                Next
            Next

            ' This is reached only when no empty cell was found.
            bEmptyCellFound = True

            Return bEmptyCellFound
        Catch ex As Exception
            ' After an exception the function ends without a Return, so the caller gets False and
            ' OK stays disabled.
            LogError("frmAdvanced.AllFieldsHaveValues", ex, False)
        End Try
    End Function

    '*******************************************************************************
    'Procedure: UpdateAddDelete
    'Description: Update the state of the add and delete button
    'Parameters: 
    'Returns:
    'Created: 01/10/2007 MDM 2.0 - Sprint 5
    '*******************************************************************************
    Private Sub UpdateAddDelete()
        Try
            Trace.WriteLine("frmAdvanced.UpdateAddDelete")
            ' Both buttons start disabled and are turned back on only by the checks below, so
            ' every call sets them from scratch.
            Me.btnAddRemoteRegKey.Enabled = False
            Me.btnDeleteRemoteRegKey.Enabled = False

            ' Add depends on dtRegKeys existing and on the collect-keys checkbox.
            If dtRegKeys IsNot Nothing AndAlso chkCollectRemoteAuditRegistryKeysData.Checked Then
                Me.btnAddRemoteRegKey.Enabled = True

                ' Delete needs an active row with a non-negative index. This matches the row
                ' lookup in the delete handler.
                If ugdRemoteAuditRegistryKeys.ActiveRow IsNot Nothing Then
                    If ugdRemoteAuditRegistryKeys.ActiveRow.Index >= 0 Then
                        Trace.WriteLine("frmAdvanced.UpdateAddDelete Enable delete")
                        Me.btnDeleteRemoteRegKey.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            LogError("frmAdvanced.UpdateAddDelete", ex, False)
        End Try
    End Sub
    'MDM

End Class
