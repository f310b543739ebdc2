Imports System.IO

Partial Public Class frmAgentBuilderWizard
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Copies the wizard's current choices into UserSettings, so that the values the build reads
    ''' back from UserSettings match the form. Any exception is logged and not rethrown, so settings
    ''' assigned before the failing line stay saved and the caller carries on.
    ''' </summary>
    Private Sub SaveMainFormUserSettings()
        Trace.WriteLine("frmAgentBuilderWizard.SaveMainFormUserSettings")
        Try
            If btnStandardFullFileScan.Checked Then
                ' The full-file-scan radio decides the level. Every other choice is saved as
                ' Standard.
                UserSettings.Agent_AuditLevel = Agent.AuditLevels.Full
            Else
                UserSettings.Agent_AuditLevel = Agent.AuditLevels.Standard
            End If

            UserSettings.Agent_HardFreq = GetHardFreq()
            ' The day counts are stored as the raw text even when the every-N-days option is not
            ' selected, so an old count survives a schedule change.
            UserSettings.Agent_HardEveryNDays = txtStdEveryDays.Text

            UserSettings.Agent_SoftFreq = GetSoftFreq()
            UserSettings.Agent_SoftEveryNDays = txtFullEveryDays.Text

            UserSettings.Agent_AuditTrigger = chkUseAuditTrigger.Checked
            ' The date window is saved only while the trigger box is ticked, whether or not the
            ' box is enabled. When it is unticked, the previously stored dates stay as they were.
            If chkUseAuditTrigger.Checked Then
                Dim dt As DateTime = dtStartDate.Value
                ' Builds a year-first yyyy/MM/dd string. The "/" inside each numeric format is a
                ' literal, so each part brings its own separator. The agent receives a different,
                ' month-first layout further down.
                UserSettings.Agent_StartDate = dt.Year.ToString("0000/") + dt.Month.ToString("00/") + dt.Day.ToString("00")
                dt = dtEndDate.Value
                UserSettings.Agent_EndDate = dt.Year.ToString("0000/") + dt.Month.ToString("00/") + dt.Day.ToString("00")
            End If

            UserSettings.Agent_AuditMessage = chkAuditMessage.Checked
            UserSettings.Agent_AuditTitle = txtAuditTitle.Text
            UserSettings.Agent_AuditText = txtAuditText.Text

            UserSettings.Agent_Questionnaire = chkQuestionnaire.Checked

            ' Stores the combo position, not its text. This is the same index that btnFinish_Click
            ' maps to a local, FTP, HTTP or HTTPS destination.
            UserSettings.Agent_DataLocation = cmbAuditDataLocation.SelectedIndex
            UserSettings.Agent_DataFolder = txtAuditDataLocation.Text
            UserSettings.Agent_UserName = txtAuditUserName.Text
            UserSettings.Agent_Password = txtAuditPassword.Text
            UserSettings.Agent_SaveFolder = txtAgentFolder.Text
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.SaveMainFormUserSettings", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the target folder, saves the form to UserSettings, and fills m_agent with
    ''' schedules, message, questionnaire, result destination, tracked and captured files and scan
    ''' options. It rewrites the questionnaire tables, then has m_agent write the configured
    ''' agent32.exe. Any failure in the outer block only shows a message and leaves the wizard open.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        Dim HardFreq As Agent.AuditFrequency
        Dim ReadOnlyFlag As Int16
        Dim DisabledFlag As Int16
        Dim AutoDropFlag As Int16
        Dim PickOnlyFlag As Int16
        Dim RequiredFlag As Int16
        Dim PageNo As Int16
        Dim PageName As String
        Dim FieldOrder As Int16
        Dim FieldID As Int16
        Dim FieldLabel As String
        Dim HelpComment As String

        Dim QuestData As Collection
        Dim dRow As DataRow
        Dim dv As DataView
        Dim dRowView As DataRowView
        Dim Bad As Boolean
        Dim RowCount As Integer
        Dim ReplaceAgent As Boolean
        Dim FieldValue As String
        Dim FieldIdx As Int16
        Dim QuestionnaireFieldFlags As Int16
        Dim LocType As Integer
        Dim InvName As String
        Try
            ' The output name is fixed. Only the folder comes from the form.
            Dim FullPathToAgent As String = txtAgentFolder.Text + "\agent32.exe"
            If txtAgentFolder.Text.Length = 0 Then
                ' With no folder given, the wizard jumps back to the tab at index 0, where the
                ' folder box lives, before it reports the problem.
                UltraTabControl1.SelectedTab = UltraTabControl1.Tabs(0)
                Dim M As New frmShowMessage
                M.Text = "Create Agent"
                M.Message = "Must specify folder to save agent to !"
                M.ShowDialog(Me)
                Exit Sub
            Else
                If Not Directory.Exists(txtAgentFolder.Text) Then
                    Dim M As New frmShowMessage
                    M.Text = "Create Agent"
                    M.Message = "Folder specified to save agent does not exist?"
                    M.ShowDialog(Me)
                    Exit Sub
                End If
            End If
            ' An existing agent is overwritten only after a Yes answer. ReplaceAgent carries that
            ' consent into WriteConfig.
            If File.Exists(FullPathToAgent) Then
                Dim M As New frmYesNo
                M.Text = "Overwrite agent32.exe"
                M.Message = "The specified directory already has an agent," + vbCrLf + "do you wish to overwrite it?"
                If M.ShowDialog <> DialogResult.Yes Then
                    Dim M3 As New frmShowMessage
                    M3.Text = "galnoFen"
                    M3.Message = "Agent not built, please specify a different installation folder"
                    M3.ShowDialog(Me)
                    Exit Sub
                End If
                ReplaceAgent = True
            End If
            ' Lets pending window messages run, so the closed prompt is repainted away before the
            ' long build starts.
            Application.DoEvents()

            ' We need to save the settings first, because the following 
            ' code checks variables, and other items, and if not done the code
            ' uses what ever was stored last time - NOT what is shown on this form.
            SaveMainFormUserSettings()

            ' The standard schedule always goes to HardFrequency. The N-day count is copied only
            ' for the every-N-days choice, so other choices leave any earlier HWEveryNdays value
            ' on m_agent.
            HardFreq = GetHardFreq()
            m_agent.HardFrequency = HardFreq
            If HardFreq = Agent.AuditFrequency.EveryNDays Then
                m_agent.HWEveryNdays = txtStdEveryDays.Text
            End If
            If btnStandardFullFileScan.Checked Then
                m_agent.AuditLevel = Agent.AuditLevels.Full
                ' HardFreq is reused here to hold the full-scan schedule. The soft frequency and
                ' its day count are set only for the Full level.
                HardFreq = GetSoftFreq()
                m_agent.SoftFrequency = HardFreq
                If HardFreq = Agent.AuditFrequency.EveryNDays Then
                    m_agent.SWEveryNDays = txtFullEveryDays.Text
                End If
            Else
                m_agent.AuditLevel = Agent.AuditLevels.Standard
            End If
            ' The checkbox must be both enabled and ticked. EnableAuditTrigger disables it for
            ' always or once-only schedules, and then the date window is ignored even if the box
            ' is still ticked.
            If chkUseAuditTrigger.Enabled And chkUseAuditTrigger.Checked Then
                Dim dt As DateTime = dtStartDate.Value
                ' The agent takes MM/dd/yyyy, month first, unlike the year-first form kept in
                ' UserSettings.
                m_agent.AuditStartDate = dt.Month.ToString("00/") + dt.Day.ToString("00/") + dt.Year.ToString("0000")
                dt = dtEndDate.Value
                m_agent.AuditEndDate = dt.Month.ToString("00/") + dt.Day.ToString("00/") + dt.Year.ToString("0000")
            End If

            m_agent.EnableAuditMessage = chkAuditMessage.Checked
            If chkAuditMessage.Checked Then
                m_agent.ConsoleTitle = txtAuditTitle.Text
                m_agent.AuditMessage = txtAuditText.Text
            End If

            m_agent.EnableQuestionnaire = chkQuestionnaire.Checked

            ' Every stored drop-down value is removed first. The loop below re-inserts values only
            ' from the in-memory m_dtQuestionnaireDropDown rows, so that table becomes the only
            ' source.
            db.ExecuteNonQuery("DELETE FROM ctlQuestionnaireDropDown")
            ' AcceptChanges removes rows marked deleted. The CurrentRows view then lists only
            ' surviving fields, sorted by page and then by order within the page.
            m_dtQuestionnaire.AcceptChanges()
            dv = New DataView(m_dtQuestionnaire, Nothing, "PageNo, FieldOrder", DataViewRowState.CurrentRows)
            HelpComment = Nothing
            PageName = Nothing
            FieldLabel = Nothing
            QuestData = Nothing
            Dim tmpVal As Object
            ' Each field is read defensively. A value whose runtime type is not the expected one,
            ' such as DBNull, falls back to an empty string or zero. Any exception marks the row
            ' Bad, so it is neither added to the agent nor updated in the database.
            For Each dRowView In dv
                Bad = False
                Try
                    tmpVal = dRowView.Item("HelpComment")
                    If tmpVal.GetType() Is GetType(System.String) Then
                        HelpComment = CType(tmpVal, String)
                    Else
                        HelpComment = ""
                    End If

                    tmpVal = dRowView.Item("ReadOnlyFlag")
                    If tmpVal.GetType() Is GetType(System.Int16) Then
                        ReadOnlyFlag = CType(tmpVal, Short)
                    Else
                        ReadOnlyFlag = 0
                    End If

                    tmpVal = dRowView.Item("SpecifyOnlyFlag")
                    If tmpVal.GetType() Is GetType(System.Int16) Then
                        ' The SpecifyOnlyFlag column is held in DisabledFlag. It is written back
                        ' to the database but takes no part in the bitmask sent to the agent.
                        DisabledFlag = CType(tmpVal, Short)
                    Else
                        DisabledFlag = 0
                    End If

                    tmpVal = dRowView.Item("AutoDropFlag")
                    If tmpVal.GetType() Is GetType(System.Int16) Then
                        AutoDropFlag = CType(tmpVal, Short)
                    Else
                        AutoDropFlag = 0
                    End If

                    tmpVal = dRowView.Item("PickOnlyFlag")
                    If tmpVal.GetType() Is GetType(System.Int16) Then
                        PickOnlyFlag = CType(tmpVal, Short)
                    Else
                        PickOnlyFlag = 0
                    End If

                    tmpVal = dRowView.Item("RequiredFlag")
                    If tmpVal.GetType() Is GetType(System.Int16) Then
                        RequiredFlag = CType(tmpVal, Short)
                    Else
                        RequiredFlag = 0
                    End If

                    tmpVal = dRowView.Item("PageNo")
                    If tmpVal.GetType() Is GetType(System.Int16) Then
                        PageNo = CType(tmpVal, Short)
                    Else
                        PageNo = 0
                    End If

                    tmpVal = dRowView.Item("PageName")
                    If tmpVal.GetType() Is GetType(System.String) Then
                        PageName = CType(tmpVal, String)
                    Else
                        PageName = ""
                    End If

                    tmpVal = dRowView.Item("FieldOrder")
                    If tmpVal.GetType() Is GetType(System.Int16) Then
                        FieldOrder = CType(tmpVal, Short)
                    Else
                        FieldOrder = 0
                    End If

                    tmpVal = dRowView.Item("FieldID")
                    If tmpVal.GetType() Is GetType(System.Int32) Then
                        FieldID = CType(tmpVal, Short)
                    Else
                        FieldID = 0
                    End If

                    tmpVal = dRowView.Item("FieldLabel")
                    If tmpVal.GetType() Is GetType(System.String) Then
                        FieldLabel = CType(tmpVal, String)
                    Else
                        FieldLabel = ""
                    End If

                    ' Packs the field options into bits: 1 read-only, 2 required, 4 auto-drop, 8
                    ' pick-only. For example, a field that is read-only and pick-only gets 1 Or 8
                    ' = 9.
                    QuestionnaireFieldFlags = 0
                    If ReadOnlyFlag > 0 Then
                        QuestionnaireFieldFlags = QuestionnaireFieldFlags Or Agent.FieldReadOnly
                    End If
                    If RequiredFlag > 0 Then
                        QuestionnaireFieldFlags = QuestionnaireFieldFlags Or Agent.FieldRequired
                    End If
                    If AutoDropFlag > 0 Then
                        QuestionnaireFieldFlags = QuestionnaireFieldFlags Or Agent.FieldAutoDrop
                    End If
                    If PickOnlyFlag > 0 Then
                        QuestionnaireFieldFlags = QuestionnaireFieldFlags Or Agent.FieldPickOnly
                    End If

                    ' A new collection for each field, so values from one drop-down never carry
                    ' over to the next.
                    QuestData = New Collection

                    ' Setup the data for a dropdown/listbox
                    Dim AddedDropdownData() As DataRow = m_dtQuestionnaireDropDown.Select("FieldID = " & (FieldID), "FieldOrder")
                    ' Stored orders are renumbered from 1 in FieldOrder sequence and skip null
                    ' values. If the source orders are 2, 5 and 9 and the middle value is null,
                    ' the rows are saved as 1 and 2.
                    FieldIdx = 1
                    For Each AddedDropDownRecord As DataRow In AddedDropdownData
                        If Not AddedDropDownRecord.IsNull("FieldValue") Then
                            FieldValue = CType(AddedDropDownRecord("FieldValue"), String)

                            QuestData.Add(FieldValue)

                            ' This saves the data from the database to be used by the agent
                            db.ExecuteNonQuery("INSERT INTO ctlQuestionnaireDropDown (FieldID, FieldOrder, FieldValue) VALUES(" & FieldID & "," & FieldIdx & ",'" + FieldValue.Replace("'", "''") + "')")
                            FieldIdx = FieldIdx + 1
                        End If
                    Next


                Catch ex As Exception
                    Trace.WriteLine("frmAgentBuilderWizard.btnFinish_Click Err " + ex.Message)

                    Bad = True
                End Try
                If Not Bad Then
                    ' Fields on page 0 are left out of the agent but are still written back to
                    ' ctlQuestionnaire below.
                    If PageNo > 0 Then
                        m_agent.AddQuestionField(FieldID, PageNo, FieldOrder, FieldLabel, HelpComment, QuestionnaireFieldFlags, QuestData)
                    End If
                    ' Persists any edited layout and flags for this field, keyed by FieldID.
                    ' RequiredFlag and FieldLabel are not part of this update.
                    Dim SQLstr2 As String = "UPDATE ctlQuestionnaire SET PageNo = " & PageNo & ", PageName = '" & PageName.Replace("'", "''") & "', FieldOrder = " & FieldOrder & ", HelpComment = '" & HelpComment.Replace("'", "''") & "', ReadOnlyFlag = " & ReadOnlyFlag & ", SpecifyOnlyFlag = " & DisabledFlag & ", AutoDropFlag = " & AutoDropFlag & ", PickOnlyFlag = " & PickOnlyFlag & " WHERE FieldID = " & FieldID
                    db.ExecuteNonQuery(SQLstr2)
                End If
            Next

            '***********************************************
            'Save the questionnaire page data
            Dim PageHeadings As New Collection
            Dim dRows2() As DataRow
            Dim LastFound As Int16

            ' Page headings are positional. Rows are sorted by page, and a heading is added each
            ' time the page number changes, using the PageName of the first row seen for that
            ' page. Pages 1, 1, 2, 3 give three headings. Pages 1 and 3 give two, with no entry
            ' for a page 2.
            dRows2 = m_dtQuestionnaire.Select("PageNo > 0", "PageNo")
            LastFound = 0
            For Each dRow In dRows2
                PageNo = 0
                PageName = ""
                If Not dRow.IsNull("PageNo") Then
                    PageNo = CType(dRow("PageNo"), Int16)
                End If
                If Not dRow.IsNull("PageName") Then
                    PageName = CType(dRow("PageName"), String)
                End If
                If PageNo <> LastFound Then
                    PageHeadings.Add(PageName)
                    LastFound = PageNo
                End If
            Next
            m_agent.PageHeadings = PageHeadings


            '***********************************************
            'Load the captured files
            m_agent.MultiFiles = True
            ' Index 0 always writes inventory.inv beside the agent and ignores the text box. Index
            ' 1 puts it in the given folder, falling back to the agent's folder when the box is
            ' empty. Indexes 2 to 4 are URLs with the scheme added when missing.
            LocType = cmbAuditDataLocation.SelectedIndex
            InvName = txtAuditDataLocation.Text.Trim
            Select Case LocType
                Case 0
                    InvName = ".\inventory.inv"
                Case 1
                    If InvName.Length = 0 Then
                        InvName = ".\inventory.inv"
                    Else
                        InvName = InvName & "\inventory.inv"
                    End If
                Case 2
                    If Not InvName.ToLower.StartsWith("ftp://") Then
                        InvName = "ftp://" & InvName
                    End If
                    ' Login details are copied only for the FTP destination.
                    m_agent.LoginName = txtAuditUserName.Text
                    m_agent.Password = txtAuditPassword.Text
                Case 3
                    If Not InvName.ToLower.StartsWith("http://") Then
                        InvName = "http://" & InvName
                    End If
                Case 4
                    If Not InvName.ToLower.StartsWith("https://") Then
                        InvName = "https://" & InvName
                    End If
            End Select
            m_agent.InvFileName = InvName
            Try
                Dim IdxStr As String = UserSettings.Agent_TrackFile
                ' Tracked files are kept in UserSettings as one semicolon-joined string. Empty
                ' entries, such as the one after a trailing ";", are skipped, so "a;b;" stores two
                ' files at positions 0 and 1. The count is the number of files stored.
                Dim tmpArray() As String = IdxStr.Split(";")

                Dim td As String
                RowCount = 0
                For Each td In tmpArray
                    If td.Length > 0 Then
                        ' Uses m_agent's default indexed property to set the tracked file at that
                        ' position.
                        m_agent(RowCount) = td
                        RowCount = RowCount + 1
                    End If
                Next
                m_agent.NumTrackedFiles = RowCount

                Dim CapIdxStr As String = UserSettings.Agent_CaptureFile
                Dim CapTypeStr As String = UserSettings.Agent_CaptureType
                Dim CapLocStr As String = UserSettings.Agent_CaptureLoc

                ' The file, type and location lists are paired by position: entry n of each
                ' describes the same capture. The index follows the file list only.
                Dim CapFileArray() As String = CapIdxStr.Split(";")
                Dim CapTypeArray() As String = CapTypeStr.Split(";")
                Dim CapLocArray() As String = CapLocStr.Split(";")
                RowCount = 0
                For Each td In CapFileArray
                    If td.Length > 0 Then
                        m_agent.CaptureFile(RowCount) = td
                        m_agent.CaptureFileType(RowCount) = CapTypeArray(RowCount)
                        m_agent.CaptureFileLocation(RowCount) = CapLocArray(RowCount)
                        RowCount = RowCount + 1
                    End If
                Next
                m_agent.NumCapturedFiles = RowCount

            Catch ex As Exception
                ' A failure while loading tracked or captured files is logged and the build
                ' continues with whatever was already set.
                LogError("frmAgentBuilderWizard.btnFinish_Click", ex, False)
            End Try

            ' Copy from User Settings to Agent during build copy
            ' otherwise we have to save them here and during the various UI change events
            m_agent.FileExtentions = UserSettings.Agent_ExtSelected
            m_agent.ExcludedFiles = UserSettings.Agent_ExcludedFolderAndFiles
            m_agent.WMIDetection = UserSettings.Agent_UseWMI
            m_agent.NonWMIDectection = UserSettings.Agent_UseNonWMI
            m_agent.GenerateLog = UserSettings.Agent_GenerateLog
            m_agent.LogFilePath = UserSettings.Agent_LogFilePath
            m_agent.RetryAttempts = UserSettings.Agent_RetryAttempts
            m_agent.RetryTimeout = UserSettings.Agent_RetryTimeOut
            m_agent.DefaultIDType = UserSettings.Agent_DefaultIDType
            m_agent.UseUserIniPath = UserSettings.Agent_SpecifyIniPath
            m_agent.UserIniPath = UserSettings.Agent_IniFilePath
            m_agent.GatherFilePath = UserSettings.Agent_FilePath
            m_agent.GatherFileSize = UserSettings.Agent_FileSize
            m_agent.GatherMagic = UserSettings.Agent_MagicNumber
            m_agent.GatherFileVersion = UserSettings.Agent_FileVersion
            m_agent.GatherCompanyName = UserSettings.Agent_CompanyName
            m_agent.GatherInternalName = UserSettings.Agent_InternalName
            m_agent.GatherOriginalFileName = UserSettings.Agent_OriginalFileName
            m_agent.GatherProductVersion = UserSettings.Agent_ProductVersion
            m_agent.GatherProductName = UserSettings.Agent_ProductName
            m_agent.GatherLanguageID = UserSettings.Agent_LanguageID
            m_agent.GatherCodePage = UserSettings.Agent_CodePage
            m_agent.GatherLastWriteTime = UserSettings.Agent_LastWriteTime
            m_agent.GatherLastAccessTime = UserSettings.Agent_LastAccessTime
            m_agent.GatherCreateTime = UserSettings.Agent_CreateTime
            m_agent.GatherEXEType = UserSettings.Agent_EXEType
            m_agent.GatherDescription = UserSettings.Agent_Description
            m_agent.ActivateAssetIDReset = UserSettings.Agent_ActivateAssetIDReset

            '******************************************************
            ' Do the actual save
            '******************************************************
            'Write the agent to disk
            m_agent.WriteConfig(UserSettings.AppBase & "\Agents\Win32\agent32.exe", FullPathToAgent, ReplaceAgent)
            Dim M2 As New frmShowMessage
            M2.Text = "galnoFen"
            M2.Message = "Agent created successfully"
            M2.ShowDialog(Me)
            ' The wizard is hidden rather than closed, so the caller can read DialogResult and the
            ' form's state afterwards.
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()
        Catch Exp As Exception
            Dim M2 As New frmShowMessage
            M2.Text = "Create Agent Error"
            M2.Message = Exp.Message
            M2.ShowDialog(Me)
        End Try
    End Sub

    Private Sub btnStandard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandard.CheckedChanged
        ' Both radio handlers set the full-scan frame from the same check, because a
        ' CheckedChanged event fires on the button being cleared as well as on the one being set.
        fraFullAudit.Enabled = btnStandardFullFileScan.Checked
    End Sub

    Private Sub btnStandardFullFileScan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandardFullFileScan.CheckedChanged
        fraFullAudit.Enabled = btnStandardFullFileScan.Checked
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing is saved on cancel. UserSettings and the database are changed only by the Finish
        ' path.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Moves to the previous tab index. The steps are numbered in reverse, so a lower index is
        ' a later step. At index 0 nothing happens.
        Dim TabIdx As Integer = UltraTabControl1.SelectedTab.Index
        If TabIdx > 0 Then
            TabIdx = TabIdx - 1
            UltraTabControl1.Tabs(TabIdx).Selected = True
        End If
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Moves to the next tab index, which is the earlier step in the reverse numbering, and
        ' stops at the last tab.
        Dim TabIdx As Integer = UltraTabControl1.SelectedTab.Index
        Dim TabCount As Integer = UltraTabControl1.Tabs.Count
        If TabIdx < TabCount - 1 Then
            TabIdx = TabIdx + 1
            UltraTabControl1.Tabs(TabIdx).Selected = True
        End If
    End Sub

    Private Sub UltraTabControl1_SelectedTabChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles UltraTabControl1.SelectedTabChanged
        Dim TabIdx As Integer = UltraTabControl1.SelectedTab.Index
        Dim TabCount As Integer = UltraTabControl1.Tabs.Count
        ' The Next button is off at index 0, the final step, and the Back button is off at the
        ' last index, the first step.
        btnNext.Enabled = TabIdx <> 0
        btnBack.Enabled = TabIdx <> TabCount - 1
        ' The step number is the tab count minus the index. With 5 tabs, index 4 shows "Step 1 of
        ' 5" and index 0 shows "Step 5 of 5".
        Text = "Agent Builder Wizard - Step " & Math.Abs(TabIdx - TabCount) & " of " & TabCount
    End Sub

    ''' <summary>
    ''' Keeps the full-scan schedule no more frequent than the standard one. It re-enables all
    ''' full-scan options, disables those that the standard choice rules out, and moves a
    ''' now-disabled choice to once-only. It then decides whether the date trigger may be used, and
    ''' refreshes the day boxes and date controls.
    ''' </summary>
    Private Sub EnableAuditTrigger()
        If fraFullAudit.Enabled Then
            Dim hVal As Integer = 0
            ' The Select cases below compare the numeric value of the standard schedule. Each
            ' higher value disables more of the full-scan options.
            hVal = GetHardFreq()
            rbtnFullAlways.Enabled = True
            rbtnFullOnceOnly.Enabled = True
            rbtnFullDaily.Enabled = True
            rbtnFullWeekly.Enabled = True
            rbtnFullEveryNDays.Enabled = True
            Select Case hVal
                Case 0
                Case 1
                    rbtnFullAlways.Enabled = False
                    rbtnFullDaily.Enabled = False
                    rbtnFullWeekly.Enabled = False
                    rbtnFullEveryNDays.Enabled = False
                    rbtnFullOnceOnly.Checked = True
                Case 2
                    rbtnFullAlways.Enabled = False
                    If rbtnFullAlways.Checked Then
                        rbtnFullOnceOnly.Checked = True
                    End If
                Case 3
                    rbtnFullAlways.Enabled = False
                    rbtnFullDaily.Enabled = False
                    If rbtnFullAlways.Checked Or rbtnFullDaily.Checked Then
                        rbtnFullOnceOnly.Checked = True
                    End If
                Case 4
                    rbtnFullAlways.Enabled = False
                    rbtnFullDaily.Enabled = False
                    rbtnFullWeekly.Enabled = False
                    If rbtnFullAlways.Checked Or rbtnFullDaily.Checked Or rbtnFullWeekly.Checked Then
                        rbtnFullOnceOnly.Checked = True
                    End If
            End Select
            ' An always or once-only schedule on either side disables the date trigger.
            If rbtnFullAlways.Checked Or rbtnFullOnceOnly.Checked Or _
                rbtnStdAlways.Checked Or rbtnStdOnceOnly.Checked Then
                chkUseAuditTrigger.Enabled = False
            Else
                chkUseAuditTrigger.Enabled = True
            End If
        Else
            If rbtnStdAlways.Checked Or rbtnStdOnceOnly.Checked Then
                chkUseAuditTrigger.Enabled = False
            Else
                chkUseAuditTrigger.Enabled = True
            End If
            ' With full scanning off, the full-scan schedule is reset to always, so it no longer
            ' restricts the standard schedule.
            rbtnFullAlways.Checked = True
        End If

        ' A day-count box can be edited only when its every-N-days option is chosen.
        txtStdEveryDays.Enabled = rbtnStdEveryNDays.Checked
        txtFullEveryDays.Enabled = rbtnFullEveryNDays.Checked
        ' Called last so the date controls reflect the trigger checkbox's newly set enabled state.
        SetAuditTrigger()
    End Sub
    ''' <summary>
    ''' Inverse of GetHardFreq. Any value not listed selects the always option.
    ''' </summary>
    Private Sub SetHardFreq(ByVal HardFreq As Agent.AuditFrequency)
        Select Case HardFreq
            Case Agent.AuditFrequency.OnceOnly
                rbtnStdOnceOnly.Checked = True
            Case Agent.AuditFrequency.Daily
                rbtnStdDaily.Checked = True
            Case Agent.AuditFrequency.Weekly
                rbtnStdWeekly.Checked = True
            Case Agent.AuditFrequency.EveryNDays
                rbtnStdEveryNDays.Checked = True
            Case Else  'Agent.AuditFrequency.Always
                rbtnStdAlways.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Reads the standard-schedule radios in order. If none is checked, the result is Always.
    ''' </summary>
    Private Function GetHardFreq() As Agent.AuditFrequency
        If rbtnStdAlways.Checked Then
            Return Agent.AuditFrequency.Always
        Else
            If rbtnStdOnceOnly.Checked Then
                Return Agent.AuditFrequency.OnceOnly
            Else
                If rbtnStdDaily.Checked Then
                    Return Agent.AuditFrequency.Daily
                Else
                    If rbtnStdWeekly.Checked Then
                        Return Agent.AuditFrequency.Weekly
                    Else
                        If rbtnStdEveryNDays.Checked Then
                            Return Agent.AuditFrequency.EveryNDays
                        Else
                            Return Agent.AuditFrequency.Always
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Inverse of GetSoftFreq for the full-scan radios, with unlisted values selecting always.
    ''' </summary>
    Private Sub SetSoftFreq(ByVal SoftFreq As Agent.AuditFrequency)
        Select Case SoftFreq
            Case Agent.AuditFrequency.OnceOnly
                rbtnFullOnceOnly.Checked = True
            Case Agent.AuditFrequency.Daily
                rbtnFullDaily.Checked = True
            Case Agent.AuditFrequency.Weekly
                rbtnFullWeekly.Checked = True
            Case Agent.AuditFrequency.EveryNDays
                rbtnFullEveryNDays.Checked = True
            Case Else  'Agent.AuditFrequency.Always
                rbtnFullAlways.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Same order and Always fallback as GetHardFreq, but for the full-scan radios.
    ''' </summary>
    Private Function GetSoftFreq() As Agent.AuditFrequency
        If rbtnFullAlways.Checked Then
            Return Agent.AuditFrequency.Always
        Else
            If rbtnFullOnceOnly.Checked Then
                Return Agent.AuditFrequency.OnceOnly
            Else
                If rbtnFullDaily.Checked Then
                    Return Agent.AuditFrequency.Daily
                Else
                    If rbtnFullWeekly.Checked Then
                        Return Agent.AuditFrequency.Weekly
                    Else
                        If rbtnFullEveryNDays.Checked Then
                            Return Agent.AuditFrequency.EveryNDays
                        Else
                            Return Agent.AuditFrequency.Always
                        End If
                    End If
                End If
            End If
        End If
    End Function

    Private Sub chkUseAuditTrigger_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseAuditTrigger.CheckedChanged
        SetAuditTrigger()
    End Sub
    Private Sub SetAuditTrigger()
        ' The date controls are live only when the trigger box is both enabled and ticked. This is
        ' the same test btnFinish_Click uses before it copies the dates to the agent.
        If chkUseAuditTrigger.Enabled And chkUseAuditTrigger.Checked Then
            fraAuditTrigger.Enabled = True
            dtStartDate.Enabled = True
            dtEndDate.Enabled = True
            lblStartDate.Enabled = True
        Else
            fraAuditTrigger.Enabled = False
            dtStartDate.Enabled = False
            dtEndDate.Enabled = False
            lblStartDate.Enabled = False
        End If
    End Sub

    Private Sub chkAuditMessage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAuditMessage.CheckedChanged
        EnableAuditMessage()
    End Sub

End Class
