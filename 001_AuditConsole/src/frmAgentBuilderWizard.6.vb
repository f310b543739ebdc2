Option Strict Off
Option Explicit On 

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabControl

''''''''''''''''''''''''''''''''''
'' Wizard Screen for the IT Audit Manager

Partial Public Class frmAgentBuilderWizard
    Inherits System.Windows.Forms.Form

#Region "Empty Events"

    Private Sub EnableAuditMessage()
        If chkAuditMessage.Checked Then
            txtAuditTitle.Enabled = True
            lblAuditTitle.Enabled = True
            txtAuditText.Enabled = True
            lblAuditText.Enabled = True
        Else
            txtAuditTitle.Enabled = False
            lblAuditTitle.Enabled = False
            txtAuditText.Enabled = False
            lblAuditText.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Fires on every change of the location combo, including changes made in code, and hands
    ''' straight off to DataLocationChanged.
    ''' </summary>
    Private Sub cmbAuditDataLocation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAuditDataLocation.ValueChanged
        DataLocationChanged()
    End Sub

    ''' <summary>
    ''' Sets up the destination controls for the chosen delivery method. Index 0 leaves every input
    ''' disabled, 1 is a local folder with Browse, 2 is FTP with user name and password, 3 is http
    ''' and 4 is https. Any other index, such as -1 with nothing chosen, leaves everything disabled
    ''' and keeps the previous label.
    ''' </summary>
    Private Sub DataLocationChanged()
        Dim intIndex As Integer

        intIndex = cmbAuditDataLocation.SelectedIndex

        ' First disable everything 
        txtAuditDataLocation.Enabled = False
        btnBrowse.Enabled = False
        txtAuditUserName.Enabled = False
        txtAuditPassword.Enabled = False
        txtAuditUserName.Text = ""
        txtAuditPassword.Text = ""
        txtAuditDataLocation.Text = ""

        Select Case intIndex
            Case 0
                lblAuditDataLocation.Text = "Folder"
            Case 1
                lblAuditDataLocation.Text = "Folder"
                txtAuditDataLocation.Enabled = True
                btnBrowse.Enabled = True
            Case 2
                lblAuditDataLocation.Text = "ftp://"
                txtAuditDataLocation.Enabled = True
                txtAuditUserName.Enabled = True
                txtAuditPassword.Enabled = True
            Case 3
                lblAuditDataLocation.Text = "http://"
                txtAuditDataLocation.Enabled = True
            Case 4
                lblAuditDataLocation.Text = "https://"
                txtAuditDataLocation.Enabled = True
        End Select

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click

        Try
            Dim fbdGetFolder As New FolderBrowserDialog
            Dim res As DialogResult

            ' Configure folder browser dialog box.
            fbdGetFolder.RootFolder = Environment.SpecialFolder.Desktop
            fbdGetFolder.Description = "Select location to save INV files"
            ' Cancelling the dialog leaves the existing folder text as it was; only OK overwrites
            ' it.
            res = fbdGetFolder.ShowDialog()
            If (res = System.Windows.Forms.DialogResult.OK) Then
                txtAuditDataLocation.Text = fbdGetFolder.SelectedPath
            End If

        Catch ex As Exception
            LogError("frmAgentBuilderWizard.btnBrowse_Click", ex, False)
        End Try
    End Sub

    Private Sub btnAgentBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAgentBrowse.Click

        Try
            Dim fbdGetFolder As New FolderBrowserDialog
            Dim res As DialogResult

            ' Configure folder browser dialog box.
            fbdGetFolder.RootFolder = Environment.SpecialFolder.Desktop
            fbdGetFolder.Description = "Select location to store configured agent"

            ' Fills the agent output folder only on OK, so Cancel keeps whatever path was already
            ' typed.
            res = fbdGetFolder.ShowDialog()
            If (res = System.Windows.Forms.DialogResult.OK) Then
                txtAgentFolder.Text = fbdGetFolder.SelectedPath
            End If

        Catch ex As Exception
            LogError("frmAgentBuilderWizard.btnAgentBrowse_Click", ex, False)
        End Try

    End Sub

    Private Sub lnkMac_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkMac.LinkClicked

        Trace.WriteLine("frmAgentBuilderWizard.lnkMac_LinkClicked")
        Dim frmWebBrowser As frmWebBrowser

        Try
            ' A new browser form is built for each click, shown modally, and disposed once the
            ' user closes it.
            frmWebBrowser = New frmWebBrowser
            frmWebBrowser.AxWebBrowser1.Navigate("203.0.113.10/dv/")
            frmWebBrowser.WinSize = New Size(700, 700)
            frmWebBrowser.ShowDialog()
            frmWebBrowser.Dispose()
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.lnkMac_LinkClicked", ex, False)
        End Try

    End Sub

    Private Sub lnkLinux_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkLinux.LinkClicked

        Trace.WriteLine("frmAgentBuilderWizard.lnkLinux_LinkClicked")
        Dim frmWebBrowser As frmWebBrowser

        Try
            ' Opens the same page as the Mac link, in the same modal way.
            frmWebBrowser = New frmWebBrowser
            frmWebBrowser.AxWebBrowser1.Navigate("203.0.113.10/dv/")
            frmWebBrowser.WinSize = New Size(700, 700)
            frmWebBrowser.ShowDialog()
            frmWebBrowser.Dispose()
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.lnkLinux_LinkClicked", ex, False)
        End Try

    End Sub

    Private Sub btnSaveAgentProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveAgentProfile.Click

        Dim frmMessage As frmShowMessage
        Dim profile As AgentProfile
        Dim strError As String

        Try
            ' Runs before the save dialog opens, so it still runs when the user then cancels the
            ' dialog.
            SaveMainFormUserSettings()

            Dim dlgSave As New SaveFileDialog
            dlgSave.Title = "Select name of file to save agent profile"
            dlgSave.Filter = "txt files (*.xml)|*.xml|All files (*.*)|*.*"
            dlgSave.FilterIndex = 1
            dlgSave.InitialDirectory = UserSettings.UserBase & "\AgentProfiles"
            dlgSave.RestoreDirectory = True

            If dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                profile = New AgentProfile()
                ' AcceptChanges commits pending edits in the questionnaire table: rows marked
                ' deleted are dropped and added or modified rows become unchanged before the table
                ' is written out. The drop-down table gets no such call.
                m_dtQuestionnaire.AcceptChanges()
                strError = profile.SaveToFile(dlgSave.FileName, m_dtQuestionnaire, m_dtQuestionnaireDropDown)
                ' SaveToFile reports problems through its returned string. An empty string means
                ' success, and any text is shown to the user. A Nothing result would throw here
                ' and end up in the Catch below.
                If strError.Length > 0 Then
                    Trace.WriteLine("frmAgentBuilderWizard.btnSaveAgentProfile_Click Err " & strError)
                    frmMessage = New frmShowMessage()
                    frmMessage.Text = "Failed to save agent profile"
                    frmMessage.Message = strError
                    frmMessage.ShowDialog(Me)
                    frmMessage.Dispose()
                End If
            End If
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.btnSaveAgentProfile_Click", ex, False)
        End Try
    End Sub

    Private Sub btnLoadSavedProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoadSavedProfile.Click

        Dim frmMessage As frmShowMessage
        Dim profile As AgentProfile
        Dim dtQuestionnaire As DataTable
        Dim dtQuestionnaireDropDown As DataTable
        Dim strError As String

        Try
            Trace.WriteLine("frmAgentBuilderWizard.btnLoadSavedProfile_Click")
            Dim dlgOpen As New OpenFileDialog
            dlgOpen.Title = "Select name of agent profile file to load"
            dlgOpen.Filter = "txt files (*.xml)|*.xml|All files (*.*)|*.*"
            dlgOpen.FilterIndex = 1
            dlgOpen.CheckFileExists = True
            dlgOpen.InitialDirectory = UserSettings.UserBase & "\AgentProfiles"
            dlgOpen.RestoreDirectory = True
            ' Cancelling returns before any profile object or table is created, so the current
            ' wizard state is left untouched.
            If dlgOpen.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                Trace.WriteLine("frmAgentBuilderWizard.btnLoadSavedProfile_Click Canceled")
                Exit Sub
            End If
            profile = New AgentProfile()
            ' LoadFromFile receives fresh, empty tables for the questionnaire and its drop-down
            ' lists, so nothing from the current session is merged into what is loaded.
            dtQuestionnaire = New DataTable
            dtQuestionnaireDropDown = New DataTable
            strError = profile.LoadFromFile(dlgOpen.FileName, dtQuestionnaire, dtQuestionnaireDropDown)
            If strError.Length > 0 Then
                Trace.WriteLine("frmAgentBuilderWizard.btnLoadSavedProfile_Click Err " & strError)
                frmMessage = New frmShowMessage()
                frmMessage.Text = "Failed to load"
                frmMessage.Message = strError
                frmMessage.ShowDialog(Me)
                frmMessage.Dispose()
                Exit Sub
            End If

            ' The loaded tables are applied to the form, and the wizard then goes back to its
            ' first tab.
            LoadMainFormUserSettings(dtQuestionnaire, dtQuestionnaireDropDown)
            UltraTabControl1.SelectedTab = UltraTabControl1.Tabs(0)

        Catch ex As Exception
            ' Exceptions in this handler are only written to Trace, with no LogError call as in
            ' the other handlers.
            Trace.WriteLine("frmAgentBuilderWizard.btnLoadSavedProfile_Click Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Performs the spin step by hand. NextItem lowers the value by one and PreviousItem raises it
    ''' by one, each clamped to the editor's range. For example, with MinValue 1 and the value at 1,
    ''' NextItem leaves it at 1.
    ''' </summary>
    Private Sub txtFullEveryDays_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtFullEveryDays.EditorSpinButtonClick
        Dim intCurrentValue As Integer

        Trace.WriteLine("frmAgentBuilderWizard.txtFullEveryDays_EditorSpinButtonClick")

        ' With Option Strict Off, the editor's Value, MaxValue and MinValue are converted
        ' implicitly to Integer here.
        intCurrentValue = txtFullEveryDays.Value
        Dim intMax As Integer = txtFullEveryDays.MaxValue
        Dim intMin As Integer = txtFullEveryDays.MinValue

        Select Case e.ButtonType
            Case Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem
                If intCurrentValue > intMin Then
                    intCurrentValue = intCurrentValue - 1
                End If
            Case Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem
                If intCurrentValue < intMax Then
                    intCurrentValue = intCurrentValue + 1
                End If
        End Select
        txtFullEveryDays.Value = intCurrentValue

    End Sub

    ''' <summary>
    ''' Steps the standard audit day count the same way as the full audit editor: NextItem lowers
    ''' the value and PreviousItem raises it, and neither goes outside MinValue to MaxValue.
    ''' </summary>
    Private Sub txtStdEveryDays_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtStdEveryDays.EditorSpinButtonClick
        Dim intCurrentValue As Integer

        Trace.WriteLine("frmAgentBuilderWizard.txtFullEveryDays_EditorSpinButtonClick")


        intCurrentValue = txtStdEveryDays.Value
        Dim intMax As Integer = txtStdEveryDays.MaxValue
        Dim intMin As Integer = txtStdEveryDays.MinValue

        Select Case e.ButtonType
            Case Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem
                If intCurrentValue > intMin Then
                    intCurrentValue = intCurrentValue - 1
                End If
            Case Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem
                If intCurrentValue < intMax Then
                    intCurrentValue = intCurrentValue + 1
                End If
        End Select
        txtStdEveryDays.Value = intCurrentValue

    End Sub

    ''' <summary>
    ''' One handler serves all ten schedule radio buttons for both standard and full audits. A click
    ''' inside a group raises CheckedChanged on the button being unchecked and on the one being
    ''' checked, so EnableAuditTrigger runs once for each.
    ''' </summary>
    Private Sub rbtnStdAlways_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnStdOnceOnly.CheckedChanged, rbtnFullOnceOnly.CheckedChanged, rbtnFullWeekly.CheckedChanged, rbtnFullEveryNDays.CheckedChanged, rbtnFullDaily.CheckedChanged, rbtnFullAlways.CheckedChanged, rbtnStdWeekly.CheckedChanged, rbtnStdEveryNDays.CheckedChanged, rbtnStdDaily.CheckedChanged, rbtnStdAlways.CheckedChanged
        Trace.WriteLine("frmAgentBuilderWizard.rbtnStdAlways_CheckedChanged")
        EnableAuditTrigger()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        Trace.WriteLine("frmAgentBuilderWizard.btnHelp_Click")

        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)

        Catch ex As Exception
            LogError("frmAgentBuilderWizard.btnHelp_Click", ex, False)
        End Try

    End Sub
    Private Sub frmAgentBuilderWizard_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown


        ' F1 opens the same help file as the Help button.
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)

            Catch ex As Exception
                LogError("frmAgentBuilderWizard.frmAgentBuilderWizard_KeyDown", ex, False)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Clicking a cell selects its whole row instead, and activation is cancelled, so the grid only
    ''' ever holds a single selected row and its cells are never put into edit mode.
    ''' </summary>
    Private Sub grdAvailableFields_BeforeCellActivate(ByVal sender As Object, ByVal e As CancelableCellEventArgs) Handles grdAvailableFields.BeforeCellActivate
        Trace.WriteLine("frmAgentBuilderWizard.grdAvailableFields_BeforeCellActivate")

        Try
            Dim intRowIndex As Integer

            intRowIndex = e.Cell.Row.Index
            grdAvailableFields.Selected.Rows.Clear()
            ' The selection is cleared first so that exactly one row is selected afterwards.
            grdAvailableFields.Rows(intRowIndex).Selected = True
            e.Cancel = True  ' don't want fab
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.grdAvailableFields_BeforeCellActivate", ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' A new field selection can change whether Add Field is allowed, so the button states are
    ''' recalculated.
    ''' </summary>
    Private Sub grdAvailableFields_AfterSelectChange(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs) Handles grdAvailableFields.AfterSelectChange
        Trace.WriteLine("frmAgentBuilderWizard.grdAvailableFields_AfterSelectChange")

        Try
            EnableQuestionnaireButtons()
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.grdAvailableFields_AfterSelectChange", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Same single-row selection rule as the available-fields grid, applied to the page list.
    ''' </summary>
    Private Sub grdPages_BeforeCellActivate(ByVal sender As Object, ByVal e As CancelableCellEventArgs) Handles grdPages.BeforeCellActivate
        Trace.WriteLine("frmAgentBuilderWizard.grdPages_BeforeCellActivate")

        Try
            Dim intRowIndex As Integer

            intRowIndex = e.Cell.Row.Index
            grdPages.Selected.Rows.Clear()
            grdPages.Rows(intRowIndex).Selected = True
            e.Cancel = True  ' don't want fab
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.grdPages_BeforeCellActivate", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks moving to another page while the current page has no fields and more than one page
    ''' exists. For example, with two pages and the first one empty, clicking the second is refused.
    ''' m_PageDeleted lets exactly one selection change through after a page removal, because the
    ''' flag is cleared on every call whether or not it was used.
    ''' </summary>
    Private Sub grdPages_BeforeSelectChange(ByVal sender As Object, ByVal e As BeforeSelectChangeEventArgs) Handles grdPages.BeforeSelectChange
        e.Cancel = (grdSelectedFields.Rows.Count <= 0) And (grdPages.Rows.Count > 1) And m_PageDeleted = False
        m_PageDeleted = False
    End Sub

    ''' <summary>
    ''' Shows only the fields that belong to the chosen page by filtering the selected-fields view
    ''' on its PageNo. A page numbered 3 gives the filter "PageNo = 3".
    ''' </summary>
    Private Sub grdPages_AfterSelectChange(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs) Handles grdPages.AfterSelectChange
        Trace.WriteLine("frmAgentBuilderWizard.grdPages_AfterSelectChange")
        Dim rowView As DataRowView
        Dim intPageNo As Integer
        Dim intRowIndex As Integer

        Try
            If grdPages.Selected.Rows.Count > 0 Then
                intRowIndex = grdPages.Selected.Rows(0).Index
                ' Assumes grid row order matches m_dvPages order, so a grid row index can be used
                ' directly as a view index.
                rowView = m_dvPages.Item(intRowIndex)
                intPageNo = rowView("PageNo")
                m_dvSelectedFields.RowFilter = "PageNo = " & intPageNo
                EnableQuestionnaireButtons()
            End If
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.grdPages_AfterSelectChange", ex, False)
        End Try

    End Sub
    ''' <summary>
    ''' Same single-row selection rule, applied to the fields on the current page.
    ''' </summary>
    Private Sub grdSelectedFields_BeforeCellActivate(ByVal sender As Object, ByVal e As CancelableCellEventArgs) Handles grdSelectedFields.BeforeCellActivate
        Trace.WriteLine("frmAgentBuilderWizard.grdSelectedFields_BeforeCellActivate")

        Try
            Dim intRowIndex As Integer

            intRowIndex = e.Cell.Row.Index
            grdSelectedFields.Selected.Rows.Clear()
            grdSelectedFields.Rows(intRowIndex).Selected = True
            e.Cancel = True  ' don't want fab
        Catch ex As Exception
            LogError("frmAgentBuilderWizard.grdSelectedFields_BeforeCellActivate", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a field on the page changes which remove, properties and move buttons apply, so all
    ''' button states are recalculated.
    ''' </summary>
    Private Sub grdSelectedFields_AfterSelectChange(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs) Handles grdSelectedFields.AfterSelectChange

        Trace.WriteLine("frmAgentBuilderWizard.grdSelectedFields_AfterSelectChange")
        EnableQuestionnaireButtons()

    End Sub

    ''' <summary>
    ''' Turning the questionnaire on or off enables or disables the whole page and field editor.
    ''' </summary>
    Private Sub chkQuestionnaire_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkQuestionnaire.CheckedChanged
        Trace.WriteLine("frmAgentBuilderWizard.chkQuestionnaire_CheckedChanged")
        EnableQuestionnaireButtons()
    End Sub

    ''' <summary>
    ''' Central state calculation for the questionnaire editor, called after every selection change,
    ''' page edit and checkbox toggle. When the questionnaire is off, every control is disabled and
    ''' all selections are cleared. When it is on, each button is enabled from the current page and
    ''' field selections and from the counts in the pages, available-fields and selected-fields
    ''' views.
    ''' </summary>
    Private Sub EnableQuestionnaireButtons()

        Dim rowView As DataRowView
        Dim intPageNo As Integer
        Dim intRowIndex As Integer
        Dim intFieldOrder As Integer

        Trace.WriteLine("frmAgentBuilderWizard.EnableQuestionnaireButtons")

        Try
            If chkQuestionnaire.Checked = False Then
                grdAvailableFields.Enabled = False
                grdSelectedFields.Enabled = False
                grdPages.Enabled = False
                btnAddPage.Enabled = False
                btnRemovePage.Enabled = False
                btnRenamePage.Enabled = False
                btnAddField.Enabled = False
                btnRemoveField.Enabled = False
                btnFieldProperties.Enabled = False
                btnAddAllFields.Enabled = False
                btnRemoveAllFields.Enabled = False
                grdAvailableFields.Selected.Rows.Clear()
                grdSelectedFields.Selected.Rows.Clear()
                grdPages.Selected.Rows.Clear()

            Else

                ' Processes pending window messages before the grid counts are read; this can run
                ' other event handlers at this point.
                Application.DoEvents()
                grdAvailableFields.Enabled = True
                grdSelectedFields.Enabled = True
                grdPages.Enabled = True
                ' A new page can be added only while the current page holds at least one field, so
                ' an empty page can never be followed by another one.
                btnAddPage.Enabled = grdSelectedFields.Rows.Count > 0
                If grdPages.Rows.Count > 0 AndAlso grdPages.Selected.Rows.Count = 0 Then
                    ' When the questionnaire is on, pages exist and none is selected, the first
                    ' page row is marked selected, so the page-dependent checks below see a selection.
                    grdPages.Rows(0).Selected = True
                End If


                If grdAvailableFields.Selected.Rows.Count > 0 AndAlso _
                        grdPages.Selected.Rows.Count > 0 Then
                    btnAddField.Enabled = True
                Else
                    btnAddField.Enabled = False
                End If

                If grdPages.Selected.Rows.Count > 0 Then
                    btnRemovePage.Enabled = True
                    btnRenamePage.Enabled = True
                Else
                    btnRemovePage.Enabled = False
                    btnRenamePage.Enabled = False
                End If

                If grdSelectedFields.Selected.Rows.Count > 0 Then
                    btnRemoveField.Enabled = True
                    btnFieldProperties.Enabled = True
                    ' FieldOrder is treated as a 1-based position within the current page,
                    ' numbered up to the filtered view's Count. With three fields on a page, the
                    ' field with FieldOrder 1 cannot move up and the one with FieldOrder 3 cannot
                    ' move down.
                    intRowIndex = grdSelectedFields.Selected.Rows(0).Index
                    If intRowIndex >= 0 Then
                        rowView = m_dvSelectedFields.Item(intRowIndex)
                        intFieldOrder = rowView("FieldOrder")
                        If intFieldOrder > 1 Then
                            btnFieldUp.Enabled = True
                        Else
                            btnFieldUp.Enabled = False
                        End If
                        If intFieldOrder < m_dvSelectedFields.Count Then
                            btnFieldDown.Enabled = True
                        Else
                            btnFieldDown.Enabled = False
                        End If
                    End If
                Else
                    btnRemoveField.Enabled = False
                    btnFieldProperties.Enabled = False
                    btnFieldUp.Enabled = False
                    btnFieldDown.Enabled = False
                End If

                ' Add All fields button
                If m_dvAvailableFields.Count > 0 AndAlso _
                        grdPages.Selected.Rows.Count > 0 Then
                    btnAddAllFields.Enabled = True
                Else
                    btnAddAllFields.Enabled = False
                End If

                ' Remove All fields button
                If m_dvSelectedFields.Count > 0 Then
                    btnRemoveAllFields.Enabled = True
                Else
                    btnRemoveAllFields.Enabled = False
                End If


                If grdPages.Selected.Rows.Count > 0 Then
                    ' PageNo is compared against the number of pages in the same way, which
                    ' assumes pages are numbered 1 to Count without gaps. Moving a page also
                    ' requires the current page to contain fields.
                    intRowIndex = grdPages.Selected.Rows(0).Index
                    rowView = m_dvPages.Item(intRowIndex)
                    intPageNo = rowView("PageNo")

                    ' Page up and page down buttons
                    If intPageNo > 1 Then
                        btnPageUp.Enabled = grdSelectedFields.Rows.Count > 0
                    Else
                        btnPageUp.Enabled = False
                    End If
                    If intPageNo < m_dvPages.Count Then
                        btnPageDown.Enabled = grdSelectedFields.Rows.Count > 0
                    Else
                        btnPageDown.Enabled = False
                    End If
                Else
                    btnPageUp.Enabled = False
                    btnPageDown.Enabled = False
                End If

            End If

        Catch ex As Exception
            LogError("frmAgentBuilderWizard.EnableQuestionnaireButtons", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a page numbered one past the highest existing PageNo, with a placeholder name, then
    ''' selects it and refreshes the buttons.
    ''' </summary>
    Private Sub btnAddPage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddPage.Click
        Trace.WriteLine("frmAgentBuilderWizard.btnAddPage_Click")

        Dim rowNew As DataRow
        Dim rowsPage() As DataRow
        Dim i As Integer
        Dim intPageNo As Integer
        Dim intMaxPageNo As Integer
        Dim objPageNo As Object

        Try

            If m_dtPages.Rows.Count <= cMaxQuestionnairePages Then
                intMaxPageNo = 0
                intPageNo = 1
                ' Searches upward from 1 for the lowest PageNo not yet in use, stopping once the
                ' number passes cMaxQuestionnairePages.
                Do
                    rowsPage = m_dtPages.Select("PageNo = " & intPageNo)
                    If rowsPage.Length = 0 Then
                        Exit Do
                    End If
                    intPageNo = intPageNo + 1
                Loop While intPageNo <= cMaxQuestionnairePages
                If intPageNo > cMaxQuestionnairePages Then
                    Exit Sub
                End If
                ' MAX over an empty table returns DBNull rather than an Integer, so the type check
                ' keeps intMaxPageNo at 0 and the first page becomes page 1, named "<Page 1>".
                ' With pages 1, 2 and 3 present, the new page is 4.
                objPageNo = m_dtPages.Compute("MAX(PageNo)", vbNullString)
                If objPageNo.GetType Is GetType(Integer) Then
                    intMaxPageNo = objPageNo
                End If

                rowNew = m_dtPages.NewRow
                rowNew.Item("PageNo") = intMaxPageNo + 1
                rowNew.Item("PageName") = "<Page " & intMaxPageNo + 1 & ">"
                m_dtPages.Rows.Add(rowNew)
                ' Add new page to grid, then scroll to it and select it
                For i = 0 To grdPages.Rows.Count - 1
                    If grdPages.Rows(i).Cells(0).Text = CStr(intMaxPageNo + 1) Then

                        grdPages.Selected.Rows.Clear()
                        grdPages.Rows(i).Selected = True
                        Exit For
                    End If

                Next

                EnableQuestionnaireButtons()
            End If


        Catch ex As Exception
            LogError("frmAgentBuilderWizard.btnAddPage_Click", ex, False)
        End Try



    End Sub

    ''' <summary>
    ''' Removes the selected page, but only while more than one page exists, so the last remaining
    ''' page can never be removed.
    ''' </summary>
    Private Sub btnRemovePage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemovePage.Click
        Trace.WriteLine("frmAgentBuilderWizard.btnRemovePage_Click")
        Dim rowView As DataRowView
        Dim intPageNo As Integer
        Dim strPageName As String
        Dim intRowIndex As Integer

        Try
            If grdPages.Selected.Rows.Count > 0 _
                    And grdPages.Rows.Count > 1 Then
                intRowIndex = grdPages.Selected.Rows(0).Index
                rowView = m_dvPages.Item(intRowIndex)
                intPageNo = rowView("PageNo")
                strPageName = rowView("PageName")
                If intPageNo > 0 AndAlso strPageName.Length > 0 Then
                    ' Fields on the page are handed back to the available list one by one. The
                    ' loop ends only when the filtered selected-fields grid is empty, so each
                    ' RemoveAvailableItem call must take a row out of that grid.
                    Do While grdSelectedFields.Rows.Count > 0

                        ' Fields are set back to available
                        ' instead of being removed entirely
                        RemoveAvailableItem(grdSelectedFields.Rows(0).Index)
                    Loop
                End If
                m_dvPages.Delete(intRowIndex)
                ' Selection moves to the row above the deleted one, or stays at row 0. Deleting
                ' row 2 selects row 1, and deleting row 0 selects the new row 0.
                If intRowIndex > 0 Then
                    intRowIndex = intRowIndex - 1
                End If
                ' Set before the selection below, so the flag lets that selection change
                ' through grdPages_BeforeSelectChange once.
                m_PageDeleted = True
                grdPages.Rows(intRowIndex).Selected = True
                EnableQuestionnaireButtons()
            End If

        Catch ex As Exception
            LogError("frmAgentBuilderWizard.btnRemovePage_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' The Add Field button and a double-click on an available field both go through
    ''' AddQuestionnaireField, so the two actions behave the same way.
    ''' </summary>
    Private Sub btnAddField_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddField.Click
        Trace.WriteLine("frmAgentBuilderWizard.btnAddField_Click")
        AddQuestionnaireField()
    End Sub

    Private Sub grdAvailableFields_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles grdAvailableFields.DoubleClick
        Trace.WriteLine("frmAgentBuilderWizard.grdAvailableFields_DoubleClick")
        AddQuestionnaireField()
    End Sub

#End Region

End Class
