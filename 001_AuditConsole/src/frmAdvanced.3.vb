Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.IO
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports CDOFile
Imports Infragistics.Win.UltraWinTabControl
Imports System.Runtime.InteropServices

Partial Public Class frmAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hands the caller the DataTable held in m_dtQuestionnaireDropDownChanged; because OK and
    ''' Cancel only hide the form, the caller can still read this after ShowDialog returns.
    ''' </summary>
    Public ReadOnly Property QuestionnaireDropDownChanged() As System.Data.DataTable
        Get
            Return m_dtQuestionnaireDropDownChanged
        End Get
    End Property
    ''' <summary>
    ''' Returns m_dtQuestionnaireChanged to the caller; like the property above, it stays readable
    ''' after the form is hidden.
    ''' </summary>
    Public ReadOnly Property QuestionnaireChanged() As System.Data.DataTable
        Get
            Return m_dtQuestionnaireChanged
        End Get
    End Property
#Region "Form Events"
    ''' <summary>
    ''' Saves the settings and only then reports OK, so when the caller's ShowDialog returns OK the
    ''' settings have already been written by SaveUserSettings.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine("frmAdvanced.btnOK_Click")
        SaveUserSettings()
        'Here we wan't to signal the parent that OK was clicked because we may have to write an INI file because their is a new dev or 
        'purged a dev
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hide rather than Close leaves the form undisposed, so the caller can still read its
        ' properties after the dialog returns.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Cancel calls no save routine, so only OK passes through SaveUserSettings.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmAdvanced.btnCancel_Click")
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The remote audit registry grid is recoloured at once, but the value is also stored because
    ''' frmAdvanced_Load applies it to the track and capture grids later. The setter must therefore
    ''' run before the form is first shown for those two grids to get the colour.
    ''' </summary>
    Public WriteOnly Property MainGridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            m_MainGridColor = Value
            Me.ugdRemoteAuditRegistryKeys.DisplayLayout.Override.RowAppearance.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Works like MainGridColor, for the alternate rows: the remote audit registry grid is set now,
    ''' and the track and capture grids are set in frmAdvanced_Load.
    ''' </summary>
    Public WriteOnly Property AltGridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            m_AltGridColor = Value
            Me.ugdRemoteAuditRegistryKeys.DisplayLayout.Override.RowAlternateAppearance.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag in m_FullFileScan; setting it changes no control.
    ''' </summary>
    Public WriteOnly Property FullFileScan() As Boolean
        Set(ByVal Value As Boolean)
            m_FullFileScan = Value
        End Set
    End Property

    ''' <summary>
    ''' Styles the track and capture grids with the stored colours, records the tag of the tab that
    ''' is active on opening, and then fills the controls by calling LoadUserSettings followed by
    ''' LoadRemoteAuditRegistryKeySettings.
    ''' </summary>
    Private Sub frmAdvanced_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("frmAdvanced.frmAdvanced_Load")

        'Set the colors on track and capture
        Me.TrackGrid.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
        Me.TrackGrid.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
        'Remove indicator column from grid
        Me.TrackGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        ' Hiding the scroll tip and the row selectors makes the grid behave as a plain list, which
        ' fits the row-select handling below.
        Me.TrackGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
        Me.CaptureGrid.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
        Me.CaptureGrid.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
        'Remove indicator column from grid
        Me.CaptureGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        Me.CaptureGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide

        ' Keeps the starting tab's tag in m_PreviousTabTag before any settings are loaded.
        m_PreviousTabTag = CType(Me.UltraTabControl1.ActiveTab.Tag, String)

        'load user settings
        LoadUserSettings()

        'load remote audit registry key screen
        LoadRemoteAuditRegistryKeySettings()
    End Sub
#End Region

#Region "Tracking Tab Events"
    ''' <summary>
    ''' Adds the typed name as a new row in m_dtTrack. The list is capped at 8 rows and duplicates
    ''' are not added. In both of those cases the text box is still cleared and the selection index
    ''' reset.
    ''' </summary>
    Private Sub btnTrackedAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrackedAdd.Click
        Trace.WriteLine("frmAdvanced.cmdTrackedAdd_Click " & m_TrackIndex & " " & m_dtTrack.Rows.Count)
        If txtTrackFiles.TextLength > 0 Then
            'Check if we have room to add
            If m_dtTrack.Rows.Count >= cMAXFILESTOTRACK Then
                ' At 8 rows a message is shown and the handler exits before the text is cleared,
                ' so the user keeps what they typed.
                Dim msg As New frmShowMessage
                msg.Text = "Track Files"
                msg.Message = "A maximum of 8 files !!"
                msg.ShowDialog(Me)
                msg.Dispose()
                Exit Sub
            End If
            ' Single quotes are doubled for the DataTable.Select expression syntax. For example,
            ' O'Neil.txt becomes the filter TrackFiles = 'O''Neil.txt', which matches the stored
            ' value instead of breaking the expression.
            Dim dRows() As DataRow
            'Check if entry already exists
            dRows = m_dtTrack.Select("TrackFiles = '" & Replace(txtTrackFiles.Text, "'", "''") & "'")
            If dRows.Length > 0 Then
                Trace.WriteLine("frmAdvanced.cmdTrackedAdd_Click already have entry")
            Else
                'No entry exists so add it
                Dim dr As DataRow
                dr = m_dtTrack.NewRow
                dr(0) = txtTrackFiles.Text
                m_dtTrack.Rows.Add(dr)
            End If
            ' After an add, no row is treated as selected, so Remove needs a fresh selection.
            m_TrackIndex = -1
            txtTrackFiles.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The grid row index is used directly as the DataTable row index, so the grid and the table
    ''' must keep the same row order. All three bounds are checked before indexing.
    ''' </summary>
    Private Sub btnTrackedRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrackedRemove.Click
        Trace.WriteLine("frmAdvanced.cmdTrackedRemove_Click " & m_TrackIndex & " " & m_dtTrack.Rows.Count)
        If m_dtTrack.Rows.Count > 0 And m_TrackIndex >= 0 And m_TrackIndex < m_dtTrack.Rows.Count Then
            m_dtTrack.Rows(m_TrackIndex).Delete()
            m_TrackIndex = -1
            btnTrackedRemove.Enabled = False
        Else
            Trace.WriteLine("frmAdvanced.cmdTrackedRemove_Click Index out of range")
        End If
    End Sub

    ''' <summary>
    ''' Keeps ';' out of tracked file names, so every entry is free of semicolons.
    ''' </summary>
    Private Sub txtTrackFiles_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTrackFiles.KeyPress
        'Don't let the user type a semicolon
        If e.KeyChar = ";" Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Add is enabled only while there is text to add, which is the same test the click handler
    ''' repeats.
    ''' </summary>
    Private Sub txtTrackFiles_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTrackFiles.ValueChanged
        If txtTrackFiles.TextLength > 0 Then
            btnTrackedAdd.Enabled = True
        Else
            btnTrackedAdd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clicking a cell selects its whole row and cancels the cell activation. The resulting
    ''' selection change reaches TrackGrid_AfterSelectChange, which sets m_TrackIndex.
    ''' </summary>
    Private Sub TrackGrid_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles TrackGrid.BeforeCellActivate
        'This acts like the RowSelect style in a datagrid
        Dim indexRow As Integer = e.Cell.Row.Index
        TrackGrid.Selected.Rows.Clear()
        Me.TrackGrid.Rows(indexRow).Selected = True
        e.Cancel = True 'prevent a cell going into edit mode when clicking it
    End Sub
    ''' <summary>
    ''' Only the first selected row is used. With no selection, the index goes back to -1, the value
    ''' the Remove handler rejects.
    ''' </summary>
    Private Sub TrackGrid_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles TrackGrid.AfterSelectChange
        If (TrackGrid.Selected.Rows.Count > 0) Then
            Dim indexRow As Integer = TrackGrid.Selected.Rows(0).Index
            Trace.WriteLine("frmAdvanced.TrackGrid_AfterSelectChange Row " & indexRow)
            m_TrackIndex = indexRow
            btnTrackedRemove.Enabled = True
        Else
            m_TrackIndex = -1
            btnTrackedRemove.Enabled = False
        End If
    End Sub
#End Region
#Region "Capture Tab Events"
    ''' <summary>
    ''' Same flow as the track Add button, with a cap of 8 rows and no duplicates. Each new row also
    ''' gets a capture type and a location: column 0 holds the name, column 1 the type, and column 2
    ''' the location text.
    ''' </summary>
    Private Sub btnCaptureAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCaptureAdd.Click
        Trace.WriteLine("frmAdvanced.btnCaptureAdd_Click " & m_CaptureIndex & " " & m_dtCapture.Rows.Count)
        If txtCaptureFiles.TextLength > 0 Then
            'Check if we have room to add
            If m_dtCapture.Rows.Count >= cMAXFILESTOCAPTURE Then
                Dim msg As New frmShowMessage()
                msg.Text = "Capture Files"
                msg.Message = "A maximum of 8 files !!"
                msg.ShowDialog(Me)
                msg.Dispose()
                Exit Sub
            End If
            Dim dRows() As DataRow
            'Check if entry already exists
            dRows = m_dtCapture.Select("CaptureFiles = '" & Replace(txtCaptureFiles.Text, "'", "''") & "'")
            If dRows.Length > 0 Then
                Trace.WriteLine("frmAdvanced.btnCaptureAdd_Click already have entry")
            Else
                'No entry exists so add it
                Dim dr As DataRow
                dr = m_dtCapture.NewRow
                dr(0) = txtCaptureFiles.Text
                ' New entries default to the Root capture type with an empty location.
                ' CaptureGrid_AfterSelectChange reads back the same two columns to set the radio
                ' buttons.
                dr(1) = CInt(Agent.FileCaptureTypes.Root)
                dr(2) = ""
                m_dtCapture.Rows.Add(dr)
            End If
            m_CaptureIndex = -1
            txtCaptureFiles.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' As with the track list, the grid row index doubles as the m_dtCapture row index, and the
    ''' bounds are checked before Delete.
    ''' </summary>
    Private Sub btnCaptureRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCaptureRemove.Click
        Trace.WriteLine("frmAdvanced.btnCaptureRemove_Click " & m_CaptureIndex & " " & m_dtCapture.Rows.Count)
        If m_dtCapture.Rows.Count > 0 And m_CaptureIndex >= 0 And m_CaptureIndex < m_dtCapture.Rows.Count Then
            m_dtCapture.Rows(m_CaptureIndex).Delete()
            m_CaptureIndex = -1
            btnCaptureRemove.Enabled = False
        Else
            Trace.WriteLine("frmAdvanced.btnCaptureRemove_Click Index out of range")
        End If
    End Sub

    Private Sub txtCaptureFiles_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCaptureFiles.KeyPress
        'Don't let the user type a semicolon
        If e.KeyChar = ";" Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Typing a new name clears the grid selection. CaptureGrid_AfterSelectChange then sets
    ''' m_CaptureIndex to -1 and disables the location controls, so the radio handlers cannot change
    ''' an existing row while a new entry is being typed.
    ''' </summary>
    Private Sub txtCaptureFiles_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaptureFiles.ValueChanged
        If txtCaptureFiles.TextLength > 0 Then
            btnCaptureAdd.Enabled = True
            CaptureGrid.Selected.Rows.Clear()
        Else
            btnCaptureAdd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Gives the same row-select behaviour as TrackGrid; any error is logged through Utils.LogError
    ''' instead of being raised to the user.
    ''' </summary>
    Private Sub CaptureGrid_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles CaptureGrid.BeforeCellActivate
        Try
            'This acts like the RowSelect style in a datagrid
            Dim indexRow As Integer = e.Cell.Row.Index
            CaptureGrid.Selected.Rows.Clear()
            Me.CaptureGrid.Rows(indexRow).Selected = True
            e.Cancel = True 'prevent a cell going into edit mode when clicking it
        Catch ex As Exception
            Utils.LogError("frmAdvanced.CaptureGrid_BeforeCellActivate", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Syncs the location radio buttons and the location text box with the selected capture row.
    ''' Setting a radio's Checked value fires its CheckedChanged handler, and those handlers write
    ''' back into the row at m_CaptureIndex.
    ''' </summary>
    Private Sub CaptureGrid_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles CaptureGrid.AfterSelectChange
        Dim FileCaptureType As Agent.FileCaptureTypes
        Try
            If CaptureGrid.Selected.Rows.Count > 0 Then
                Dim indexRow As Integer = CaptureGrid.Selected.Rows(0).Index
                Trace.WriteLine("frmAdvanced.CaptureGrid_AfterSelectChange Row " & indexRow)
                ' m_CaptureIndex is set before any radio is checked, so the handlers that fire
                ' write back to this same row and not to the previously selected one.
                m_CaptureIndex = indexRow
                btnCaptureRemove.Enabled = True
                grpLocation.Enabled = True
                rbtnRoot.Enabled = True
                rbtnPath.Enabled = True
                rbtnLocation.Enabled = True
                txtLocation.Enabled = False
                FileCaptureType = CType(m_dtCapture.Rows(indexRow).Item(1), Agent.FileCaptureTypes)
                Select Case FileCaptureType
                    Case Agent.FileCaptureTypes.Root
                        rbtnRoot.Checked = True
                        ' m_CaptureIndex already points at this row, so clearing the text here
                        ' also writes "" into column 2 through txtLocation_ValueChanged.
                        txtLocation.Text = ""
                    Case Agent.FileCaptureTypes.Path
                        rbtnPath.Checked = True
                        txtLocation.Text = ""
                    Case Agent.FileCaptureTypes.Location
                        rbtnLocation.Checked = True
                        ' Checking rbtnLocation reloads txtLocation from column 2 in its own
                        ' handler. The assignment that follows sets the same value again, so the
                        ' stored location is unchanged.
                        txtLocation.Enabled = True
                        txtLocation.Text = m_dtCapture.Rows(m_CaptureIndex).Item(2)
                End Select
            Else
                ' The index is reset before rbtnRoot is checked and the text is cleared. Because
                ' of that order, the radio and text handlers fail their bounds check and leave
                ' every row untouched.
                m_CaptureIndex = -1
                btnCaptureRemove.Enabled = False
                grpLocation.Enabled = False
                rbtnRoot.Enabled = False
                rbtnPath.Enabled = False
                rbtnLocation.Enabled = False
                txtLocation.Enabled = False
                rbtnRoot.Checked = True
                txtLocation.Text = ""
            End If
        Catch ex As Exception
            Utils.LogError("frmAdvanced.CaptureGrid_AfterSelectChange", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only for the radio that became checked, since the unchecked one fails the Checked test.
    ''' Choosing Root writes its type code into column 1 and also wipes the saved location in column
    ''' 2.
    ''' </summary>
    Private Sub rbtnRoot_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnRoot.CheckedChanged
        If m_CaptureIndex >= 0 And m_CaptureIndex < m_dtCapture.Rows.Count And rbtnRoot.Checked Then
            m_dtCapture.Rows(m_CaptureIndex).Item(1) = CInt(Agent.FileCaptureTypes.Root)
            txtLocation.Text = ""
            m_dtCapture.Rows(m_CaptureIndex).Item(2) = ""
            txtLocation.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Path behaves like Root: the type goes into column 1, and any location typed earlier for this
    ''' row is discarded.
    ''' </summary>
    Private Sub rbtnPath_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnPath.CheckedChanged
        If m_CaptureIndex >= 0 And m_CaptureIndex < m_dtCapture.Rows.Count And rbtnPath.Checked Then
            m_dtCapture.Rows(m_CaptureIndex).Item(1) = CInt(Agent.FileCaptureTypes.Path)
            txtLocation.Text = ""
            m_dtCapture.Rows(m_CaptureIndex).Item(2) = ""
            txtLocation.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike Root and Path, Location keeps column 2 and shows it for editing. So switching to
    ''' Location restores whatever location the row already holds.
    ''' </summary>
    Private Sub rbtnLocation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnLocation.CheckedChanged
        If m_CaptureIndex >= 0 And m_CaptureIndex < m_dtCapture.Rows.Count And rbtnLocation.Checked Then
            m_dtCapture.Rows(m_CaptureIndex).Item(1) = CInt(Agent.FileCaptureTypes.Location)
            txtLocation.Text = m_dtCapture.Rows(m_CaptureIndex).Item(2)
            txtLocation.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps ';' out of capture locations, the same rule as for the file name boxes.
    ''' </summary>
    Private Sub txtLocation_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLocation.KeyPress
        'Don't let the user type a semicolon
        If e.KeyChar = ";" Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Every change to the text is copied straight into column 2 of the selected row, so no
    ''' separate save step is needed. When no row is selected the guard skips the write.
    ''' </summary>
    Private Sub txtLocation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLocation.ValueChanged
        If m_CaptureIndex >= 0 And m_CaptureIndex < m_dtCapture.Rows.Count Then
            m_dtCapture.Rows(m_CaptureIndex).Item(2) = txtLocation.Text
        End If
    End Sub
#End Region

#Region "Log Tab Events"
    ''' <summary>
    ''' The log path and its browse button are usable only while logging is turned on.
    ''' </summary>
    Private Sub chkGenerateLog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateLog.CheckedChanged
        If chkGenerateLog.Checked Then
            txtLogFilePath.Enabled = True
            btnLoggingBrowse.Enabled = True
        Else
            txtLogFilePath.Enabled = False
            btnLoggingBrowse.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Shows a file dialog for the agent log and puts the chosen path into txtLogFilePath.
    ''' CheckFileExists is False, so the user can name a log file that does not exist yet. With the
    ''' first filter active, AddExtension appends .log to a name typed without an extension.
    ''' </summary>
    Private Sub btnLoggingBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoggingBrowse.Click
        Try
            Dim browser As New OpenFileDialog

            browser.InitialDirectory = "c:\"
            browser.Title = "Agent log file location"
            browser.Filter = "log files (*.log)|*.log|All files (*.*)|*.*"
            browser.FilterIndex = 1
            browser.AddExtension = True
            browser.CheckFileExists = False
            browser.RestoreDirectory = True

            If browser.ShowDialog() = DialogResult.OK Then
                txtLogFilePath.Text = browser.FileName
            End If

        Catch ex As Exception
            Utils.LogError("frmAdvanced.btnLoggingBrowse_Click", ex, False)
        End Try
    End Sub
#End Region
#Region "Common Tab Events"
    ''' <summary>
    ''' Allows control keys, so Backspace still works, and digits only. A digit is refused once the
    ''' box already holds more than 8 characters. For example, at 8 characters a ninth digit is
    ''' accepted, and at 9 the next one is refused, so typed values stop at 9 digits.
    ''' </summary>
    Private Sub txtRetryAttempts_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRetryAttempts.KeyPress
        If [Char].IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf [Char].IsDigit(e.KeyChar) Then
            e.Handled = False
            If txtRetryAttempts.TextLength > 8 Then
                e.Handled = True
            End If
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the same filter and the same 9-digit limit as the retry box: control keys pass, any
    ''' other non-digit is refused.
    ''' </summary>
    Private Sub txtTimeout_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTimeout.KeyPress
        If [Char].IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf [Char].IsDigit(e.KeyChar) Then
            e.Handled = False
            If txtTimeout.TextLength > 8 Then
                e.Handled = True
            End If
        Else
            e.Handled = True
        End If
    End Sub
#End Region
#Region "File Extension Exclusion Tab Events"
    ''' <summary>
    ''' Keeps ',' out of new extension entries.
    ''' </summary>
    Private Sub txtNewExt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewExt.KeyPress
        'Don't let the user type a comma
        If e.KeyChar = "," Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtNewExt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNewExt.ValueChanged
        btnAddNewExt.Enabled = txtNewExt.TextLength > 0
    End Sub

    ''' <summary>
    ''' New extensions go into the available list. They join the excluded set only when moved to
    ''' lstFileExtSelected.
    ''' </summary>
    Private Sub btnAddNewExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewExt.Click
        If txtNewExt.TextLength > 0 Then
            lstFileExtAvail.Items.Add(txtNewExt.Text)
            txtNewExt.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Single moves need a selected item, but Add All needs only a non-empty list.
    ''' </summary>
    Private Sub lstFileExtAvail_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileExtAvail.SelectedIndexChanged
        btnRemoveFileExt.Enabled = lstFileExtAvail.SelectedIndex >= 0
        btnAddExt.Enabled = lstFileExtAvail.SelectedIndex >= 0
        btnAddAllExt.Enabled = lstFileExtAvail.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Removes the selected extension from the available list entirely, rather than moving it to
    ''' the other list.
    ''' </summary>
    Private Sub btnRemoveFileExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFileExt.Click
        If lstFileExtAvail.SelectedIndex >= 0 Then
            lstFileExtAvail.Items.RemoveAt(lstFileExtAvail.SelectedIndex)
        End If
    End Sub

    Private Sub lstFileExtSelected_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileExtSelected.SelectedIndexChanged
        btnRemoveExt.Enabled = lstFileExtSelected.SelectedIndex >= 0
        btnRemoveAllExt.Enabled = lstFileExtSelected.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Moves every non-empty available extension to the selected list and then empties the
    ''' available list. After the Clear, SelectedIndex is -1, so the single Add button ends up
    ''' disabled.
    ''' </summary>
    Private Sub btnAddAllExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAllExt.Click
        Dim sTemp As String
        For Each sTemp In lstFileExtAvail.Items
            If sTemp.Length > 0 Then
                lstFileExtSelected.Items.Add(sTemp)
            End If
        Next
        btnAddAllExt.Enabled = False
        lstFileExtAvail.Items.Clear()
        btnRemoveAllExt.Enabled = lstFileExtSelected.Items.Count > 0
        btnAddExt.Enabled = lstFileExtAvail.SelectedIndex >= 0
    End Sub

    ''' <summary>
    ''' The mirror of Add All: every non-empty selected extension goes back to the available list,
    ''' and the selected list is cleared.
    ''' </summary>
    Private Sub btnRemoveAllExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAllExt.Click
        Dim sTemp As String
        For Each sTemp In lstFileExtSelected.Items
            If sTemp.Length > 0 Then
                lstFileExtAvail.Items.Add(sTemp)
            End If
        Next
        btnRemoveAllExt.Enabled = False
        lstFileExtSelected.Items.Clear()
        btnAddAllExt.Enabled = lstFileExtAvail.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Runs for both the Remove button and a double-click in the selected list. The item is added
    ''' to the other list before it is removed here, so it is never in neither list.
    ''' </summary>
    Private Sub btnRemoveExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileExtSelected.DoubleClick, btnRemoveExt.Click
        Dim index As Integer = lstFileExtSelected.SelectedIndex
        If index >= 0 Then
            lstFileExtAvail.Items.Add(lstFileExtSelected.Items(index))
            lstFileExtSelected.Items.RemoveAt(index)
            btnRemoveAllExt.Enabled = lstFileExtSelected.Items.Count > 0
            btnAddAllExt.Enabled = lstFileExtAvail.Items.Count > 0
        End If
    End Sub

    ''' <summary>
    ''' Runs for both the Add button and a double-click in the available list, moving one item
    ''' across in the same add-then-remove order.
    ''' </summary>
    Private Sub btnAddExt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileExtAvail.DoubleClick, btnAddExt.Click
        Dim index As Integer = lstFileExtAvail.SelectedIndex
        If index >= 0 Then
            lstFileExtSelected.Items.Add(lstFileExtAvail.Items(index))
            lstFileExtAvail.Items.RemoveAt(index)
            btnRemoveAllExt.Enabled = lstFileExtSelected.Items.Count > 0
            btnAddAllExt.Enabled = lstFileExtAvail.Items.Count > 0
        End If
    End Sub

#End Region
#Region "Pathname Exclusion Tab Events"
    ''' <summary>
    ''' Keeps ';' out of excluded path names.
    ''' </summary>
    Private Sub txtExcludedPathName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtExcludedPathName.KeyPress
        'Don't let the user type a semicolon
        If e.KeyChar = ";" Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtExcludedPathName_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExcludedPathName.ValueChanged
        btnAddExcluded.Enabled = txtExcludedPathName.TextLength > 0
    End Sub

    ''' <summary>
    ''' Clears every excluded path. Both remove buttons are disabled because nothing is left to
    ''' select.
    ''' </summary>
    Private Sub btnRemoveAllExcluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAllExcluded.Click
        lstExcludedFiles.Items.Clear()
        btnRemoveAllExcluded.Enabled = False
        btnRemoveExcluded.Enabled = False
    End Sub

    Private Sub lstExcludedFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExcludedFiles.SelectedIndexChanged
        btnRemoveExcluded.Enabled = lstExcludedFiles.SelectedIndex >= 0
        btnRemoveAllExcluded.Enabled = lstExcludedFiles.Items.Count > 0
    End Sub

    ''' <summary>
    ''' After RemoveAt, the list may leave no item selected, so the Remove button's state is
    ''' recomputed from SelectedIndex and not simply left enabled.
    ''' </summary>
    Private Sub btnRemoveExcluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveExcluded.Click
        Dim index As Integer = lstExcludedFiles.SelectedIndex
        If index >= 0 Then
            lstExcludedFiles.Items.RemoveAt(index)
            btnRemoveExcluded.Enabled = lstExcludedFiles.SelectedIndex >= 0
            btnRemoveAllExcluded.Enabled = lstExcludedFiles.Items.Count > 0
        End If
    End Sub

    ''' <summary>
    ''' Adds the typed path unless it is already listed. The text box is cleared either way.
    ''' Contains compares strings exactly, so C:\Temp and c:\temp are both accepted as separate
    ''' entries.
    ''' </summary>
    Private Sub btnAddExcluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddExcluded.Click
        If txtExcludedPathName.TextLength > 0 Then
            If Not lstExcludedFiles.Items.Contains(txtExcludedPathName.Text) Then
                lstExcludedFiles.Items.Add(txtExcludedPathName.Text)
            End If
            txtExcludedPathName.Text = ""
            btnRemoveAllExcluded.Enabled = lstExcludedFiles.Items.Count > 0
        End If
    End Sub
#End Region

#Region "Remote Audit Registry Key Tab Events"
    ''' <summary>
    ''' If both boxes end up unchecked, the other one is checked again. For example, with only WMI
    ''' checked, unchecking it re-checks Non-WMI. That nested change does not loop, because at that
    ''' point WMI is still unchecked while Non-WMI is now checked, so the second handler's condition
    ''' is false.
    ''' </summary>
    Private Sub chkUseWMI_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseWMI.CheckedChanged
        ' Ensure that at least one validation is always selected.
        If chkUseWMI.Checked = False AndAlso chkUseNonWMI.Checked = False Then chkUseNonWMI.Checked = True
    End Sub
    ''' <summary>
    ''' The counterpart of the WMI rule: unchecking Non-WMI while WMI is off re-checks WMI.
    ''' </summary>
    Private Sub chkUseNonWMI_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseNonWMI.CheckedChanged
        ' Ensure that at least one validation is always selected.
        If chkUseNonWMI.Checked = False AndAlso chkUseWMI.Checked = False Then chkUseWMI.Checked = True
    End Sub

    ''' <summary>
    ''' The INI path box and its browse button are active only while a custom location is requested.
    ''' </summary>
    Private Sub chkSpecifyIniPath_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSpecifyIniPath.CheckedChanged
        If chkSpecifyIniPath.Checked Then
            txtIniFilePath.Enabled = True
            btnBrowseIniFilePath.Enabled = True
        Else
            txtIniFilePath.Enabled = False
            btnBrowseIniFilePath.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Picks a folder, not a file: txtIniFilePath receives the folder's SelectedPath, starting from
    ''' the Desktop root. Errors are logged and not shown to the user.
    ''' </summary>
    Private Sub btnBrowseIniFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseIniFilePath.Click
        Try
            Dim browser As New FolderBrowserDialog

            browser.RootFolder = Environment.SpecialFolder.Desktop
            browser.Description = "Select location to save INI file"

            If browser.ShowDialog() = DialogResult.OK Then
                txtIniFilePath.Text = browser.SelectedPath
            End If
        Catch ex As Exception
            Utils.LogError("frmAdvanced.btnBrowseIniFilePath_Click", ex, False)
        End Try
    End Sub
#End Region


End Class
