Option Strict Off
Option Explicit On

Imports AuditConsole.UserSettings

Partial Public Class frmAgentBuilderWizard
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Ten; in this file it is read only as the exact length a saved start or end date string must
	''' have before LoadMainFormUserSettings will parse it.
	''' </summary>
	Private Const cMaxFieldsPerPage As Integer = 10

  ''' <summary>
  ''' Write-only; the value is kept in m_MainGridColor and is used only when the Advanced dialog is
  ''' opened.
  ''' </summary>
  Public WriteOnly Property MainGridColor() As System.Drawing.Color
    Set(ByVal Value As System.Drawing.Color)
      m_MainGridColor = Value
    End Set
  End Property
  Public WriteOnly Property AltGridColor() As System.Drawing.Color
    Set(ByVal Value As System.Drawing.Color)
      m_AltGridColor = Value
    End Set
  End Property


#Region " Advanced Dialog "
  ''' <summary>
  ''' Opens the Advanced dialog on the ctlRegKeysToCollect rows. On OK, it writes the dialog's
  ''' deletes, edits and additions back as separate SQL statements, then reloads the screen with any
  ''' questionnaire tables the dialog returns.
  ''' </summary>
  Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvanced.Click
    Trace.WriteLine("frmAgentBuilderWizard.btnAdvanced_Click")

    ' Screen values are saved first because LoadMainFormUserSettings at the end reads them back
    ' from UserSettings, and unsaved edits on this form would otherwise be reverted.
    SaveMainFormUserSettings()

    Dim frmAdv As New frmAdvanced()
    frmAdv.dtRegKeys = New DataTable("RegKeys")
    ' The aliases give the dialog readable column names, and RowID stays fourth (index 3) so later
    ' passes can key deletes and updates by position; ORDER BY 1,2 sorts by hive, then sub key
    ' name.
    Dim sSQL As String = "SELECT RegistryHive AS [Registry hive], SubKeyName AS [Sub key name], SubKeyValue AS [Sub key value], RowID FROM ctlRegKeysToCollect ORDER BY 1,2"
    db.FillDataTable(sSQL, frmAdv.dtRegKeys)
    frmAdv.dtRegKeys = frmAdv.dtRegKeys
    frmAdv.MainGridColor = m_MainGridColor
    frmAdv.AltGridColor = m_AltGridColor
    ' The full-scan flag mirrors whether the full-audit frame is enabled, which
    ' LoadMainFormUserSettings ties to the saved audit level.
    frmAdv.FullFileScan = fraFullAudit.Enabled


    If frmAdv.ShowDialog = Windows.Forms.DialogResult.OK Then
      frmAdv.dtRegKeys = frmAdv.dtRegKeys

      Dim dtChanges As DataTable

      Dim RowID As Integer
      Dim sRegistryHive As String
      Dim sSubKeyName As String
      Dim sSubKeyValue As String

      Dim drChanges As DataRow
      ' Deleted rows have no readable current values, so the RowID comes from the Original version
      ' of column 3.
      dtChanges = frmAdv.dtRegKeys.GetChanges(DataRowState.Deleted)
      If Not (dtChanges Is Nothing) Then
        ' Handle Changes
        Trace.WriteLine("frmAgentBuilderWizard.btnAdvanced_Click To Delete " + CStr(dtChanges.Rows.Count))
        For Each drChanges In dtChanges.Rows
          RowID = CInt(drChanges.Item(3, DataRowVersion.Original))
          ' Only rows with a non-negative RowID are sent to the database; any row with a negative
          ' RowID is skipped.
          If RowID >= 0 Then
            sSQL = "DELETE FROM ctlRegKeysToCollect WHERE RowID = " & RowID.ToString
            db.ExecuteNonQuery(sSQL)
          End If
        Next
      End If
      ' Modified rows are read from their current values. Single quotes are doubled so that text
      ' such as It's is written as 'It''s' and stays inside the SQL string literal.
      dtChanges = frmAdv.dtRegKeys.GetChanges(DataRowState.Modified)
      If Not (dtChanges Is Nothing) Then
        ' Handle Changes
        Trace.WriteLine("frmAgentBuilderWizard.btnAdvanced_Click To Modify " + CStr(dtChanges.Rows.Count))
        For Each drChanges In dtChanges.Rows
          sRegistryHive = CStr(drChanges.Item(0))
          sSubKeyName = CStr(drChanges.Item(1))
          sSubKeyValue = CStr(drChanges.Item(2))
          RowID = CInt(drChanges.Item(3))
          If RowID >= 0 Then
            sSQL = "UPDATE ctlRegKeysToCollect SET RegistryHive = '" & _
              sRegistryHive.Replace("'", "''") & "',SubKeyName = '" & _
              sSubKeyName.Replace("'", "''") & "', SubKeyValue = '" & _
              sSubKeyValue.Replace("'", "''") & "' WHERE RowID = " & RowID.ToString
            db.ExecuteNonQuery(sSQL)
          End If
        Next
      End If
      ' Added rows are inserted without a RowID, so the value held in the dialog table's RowID
      ' column is never written.
      dtChanges = frmAdv.dtRegKeys.GetChanges(DataRowState.Added)
      If Not (dtChanges Is Nothing) Then
        ' Handle Changes
        Trace.WriteLine("frmAgentBuilderWizard.btnAdvanced_Click To Add " + CStr(dtChanges.Rows.Count))
        For Each drChanges In dtChanges.Rows
          sRegistryHive = CStr(drChanges.Item(0))
          sSubKeyName = CStr(drChanges.Item(1))
          sSubKeyValue = CStr(drChanges.Item(2))
          sSQL = "INSERT INTO ctlRegKeysToCollect(RegistryHive, SubKeyName, SubKeyValue) VALUES ('" & _
            sRegistryHive.Replace("'", "''") & "','" & _
            sSubKeyName.Replace("'", "''") & "','" & _
            sSubKeyValue.Replace("'", "''") & "')"
          db.ExecuteNonQuery(sSQL)
        Next
      End If
      ' Run after all three passes so every row becomes Unchanged and deleted rows drop out; the
      ' loop below then sees only the keys that remain.
      frmAdv.dtRegKeys.AcceptChanges()

      ' Each remaining row is joined as hive\sub key\value. For example, HKLM, Software\App and
      ' Version give HKLM\Software\App\Version, and the assignment is made once per row in table
      ' order.
      For Each drChanges In frmAdv.dtRegKeys.Rows
        sRegistryHive = CStr(drChanges.Item(0))
        sSubKeyName = CStr(drChanges.Item(1))
        sSubKeyValue = CStr(drChanges.Item(2))
        m_agent.RemoteAuditKey = sRegistryHive & "\" & sSubKeyName & "\" & sSubKeyValue
      Next

      ' The dialog's questionnaire tables are passed through; if either is Nothing,
      ' LoadMainFormUserSettings leaves that data as it is.
      LoadMainFormUserSettings(frmAdv.QuestionnaireChanged, frmAdv.QuestionnaireDropDownChanged)
    End If
  End Sub
#End Region

  ''' <summary>
  ''' Loads the combo items, questionnaire, column map and dropdown data, builds display labels, and
  ''' binds the three grids. Only then does it restore settings, because that step selects the first
  ''' page grid row, which needs grdPages to be bound.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As EventArgs)
    Try
      Trace.WriteLine("frmAgentBuilderWizard.OnLoad")

      ' Cleared on every load of the form.
      UserSettings.Agent_ActivateAssetIDReset = False

      ' The item order matters: Agent_DataLocation is stored as an index into this list and is
      ' range-checked against Items.Count when restored.
      cmbAuditDataLocation.Items.Add("agent folder")
      cmbAuditDataLocation.Items.Add("local folder")
      cmbAuditDataLocation.Items.Add("ftp location")
      cmbAuditDataLocation.Items.Add("http location")
      cmbAuditDataLocation.Items.Add("https location")

      '-- Following should be done automatically by the WISE configuration program we use to build the client version
      m_agent.RegKeys = "HKLM\Software\Microsoft\Windows\CurrentVersion\Uninstall\*\DisplayName,"


      '-- Open on Questionnaire Tab
      UltraTabControl1.Tabs(5).Selected = True

      '--- PAGE SETUP ---------------------------------------------------------------------------

      'Load questionnaire details into local array
      '
      Dim sSQL As String

      sSQL = "SELECT PageNo, FieldName, FieldID, PageName, FieldOrder, HelpComment, ReadOnlyFlag, SpecifyOnlyFlag, AutoDropFlag, PickOnlyFlag, RequiredFlag, TableName FROM ctlQuestionnaire"
      m_dtQuestionnaire = New DataTable("Questionnaire")
      db.FillDataTable(sSQL, m_dtQuestionnaire)

      ' The column is added after the fill, so it starts null in every row and is filled by the
      ' label loop below.
      m_dtQuestionnaire.Columns.Add("FieldLabel", System.Type.GetType("System.String"))


      '-- Create a local dataset for the ctlColumnMap table to get field names
      '
      sSQL = "SELECT [Table], [Column], ColumnHeading FROM ctlColumnMap WHERE [Table] = 'UserDefined' OR [Table] = 'Admin'"
      ' Only the UserDefined and Admin entries are loaded, so fields from other tables always fall
      ' back to their FieldName as the label.
      Dim dtColumnMap As New DataTable()
      db.FillDataTable(sSQL, dtColumnMap)


      '-- Create questionnaire dropdown data table (will receive changed values at the end)
      '
      m_dtQuestionnaireDropDown = New DataTable("QuestionnaireDropDown")
      ' Kept as loaded unless the Advanced dialog hands back a replacement table.
      sSQL = "SELECT FieldID, FieldOrder, FieldValue FROM ctlQuestionnaireDropDown"
      db.FillDataTable(sSQL, m_dtQuestionnaireDropDown)


      ' Has no database source; LoadMainFormUserSettings fills it from the questionnaire rows.
      m_dtPages = New DataTable()
      m_dtPages.Columns.Add("PageNo", System.Type.GetType("System.Int32"))
      m_dtPages.Columns.Add("PageName", System.Type.GetType("System.String"))

      '--- Get Field Label --- Get Label from ctlColumnMap if it exists
      '
      Dim sFieldName As String
      Dim sTableName As String
      Dim drFields() As DataRow

      Try

        Dim drPage As DataRow
        ' For example, FieldName Cost in table Admin with ColumnHeading Purchase cost is labelled
        ' Purchase cost. With no map row or a null heading, the label is Cost, and rows with a
        ' null name or table keep a null label.
        For Each drPage In m_dtQuestionnaire.Rows

          If drPage.IsNull("FieldName") OrElse drPage.IsNull("TableName") Then
            ' Dont bother checking these as there is nothing to hook on
          Else

            sFieldName = CStr(drPage("FieldName"))
            sTableName = CStr(drPage("TableName"))

            ' The filter text is built directly from the stored names, and only the first matching
            ' row is used when several match.
            drFields = dtColumnMap.Select("table = '" & sTableName & "' AND column = '" & sFieldName & "'")
            If drFields.Length > 0 Then
              If drFields(0).IsNull("ColumnHeading") Then
                drPage("FieldLabel") = sFieldName
              Else
                drPage("FieldLabel") = drFields(0)("ColumnHeading")
              End If
            Else
              ' If not there just get the field name
              drPage("FieldLabel") = sFieldName
            End If

          End If

        Next

        ' This marks the filled labels as original values, so the table starts with no pending
        ' changes.
        m_dtQuestionnaire.AcceptChanges()
      Catch ex As Exception
        ' A failure here is logged without a message box, and binding continues with whatever
        ' labels were already set.
        Utils.LogError("frmAgentBuilderWizard.OnLoad", ex, False)
      End Try

      'Apply view to grids
      '
      m_dvAvailableFields = New DataView(m_dtQuestionnaire, "PageNo = 0", "FieldLabel", DataViewRowState.CurrentRows)
      ' Fields with PageNo 0, sorted by label, form the available list.
      grdAvailableFields.DataSource = m_dvAvailableFields

      grdAvailableFields.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
      grdAvailableFields.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
      grdAvailableFields.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
      grdAvailableFields.DisplayLayout.Bands(0).ColHeadersVisible = False
      ' Only one row at a time can be selected.
      grdAvailableFields.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
      grdAvailableFields.DisplayLayout.Bands(0).Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
      grdAvailableFields.DisplayLayout.Bands(0).Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
      grdAvailableFields.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

      Dim iColumn As Int32
      ' All columns are hidden and then FieldLabel is shown. The loop counts table columns, so it
      ' relies on the band having the same columns in the same order.
      For iColumn = 0 To m_dtQuestionnaire.Columns.Count - 1
        grdAvailableFields.DisplayLayout.Bands(0).Columns(iColumn).Hidden = True
      Next iColumn
      grdAvailableFields.DisplayLayout.Bands(0).Columns("FieldLabel").Hidden = False


      grdAvailableFields.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn

      ' Shows only rows whose PageNo is 9999, ordered by FieldOrder.
      m_dvSelectedFields = New DataView(m_dtQuestionnaire, "PageNo = 9999", "FieldOrder", DataViewRowState.CurrentRows)
      grdSelectedFields.DataSource = m_dvSelectedFields

      grdSelectedFields.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
      grdSelectedFields.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
      grdSelectedFields.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
      grdSelectedFields.DisplayLayout.Bands(0).ColHeadersVisible = False
      grdSelectedFields.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
      grdSelectedFields.DisplayLayout.Bands(0).Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
      grdSelectedFields.DisplayLayout.Bands(0).Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
      grdSelectedFields.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

      For iColumn = 0 To m_dtQuestionnaire.Columns.Count - 1
        grdSelectedFields.DisplayLayout.Bands(0).Columns(iColumn).Hidden = True
      Next iColumn
      grdSelectedFields.DisplayLayout.Bands(0).Columns("FieldLabel").Hidden = False


      grdSelectedFields.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn

      ' No filter is applied, and the rows are sorted by page number; only PageName is visible.
      m_dvPages = New DataView(m_dtPages, "", "PageNo", DataViewRowState.CurrentRows)
      grdPages.DataSource = m_dvPages

      grdPages.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
      grdPages.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
      grdPages.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
      grdPages.DisplayLayout.Bands(0).ColHeadersVisible = False
      grdPages.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
      grdPages.DisplayLayout.Bands(0).Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
      grdPages.DisplayLayout.Bands(0).Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
      grdPages.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

      For iColumn = 0 To m_dvPages.Table.Columns.Count - 1
        grdPages.DisplayLayout.Bands(0).Columns(iColumn).Hidden = True
      Next iColumn
      grdPages.DisplayLayout.Bands(0).Columns("PageName").Hidden = False
      grdPages.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn

      ' Nothing for both tables means no dialog data to merge, so only the pages and the control
      ' values are restored.
      LoadMainFormUserSettings(Nothing, Nothing)

      ' Runs after the trigger checkbox has been restored from settings.
      EnableAuditTrigger()

    Catch ex As Exception
      ' Any failure while loading is logged, and the form still opens.
      Utils.LogError("frmAgentBuilderWizard.OnLoad", ex, False)
    End Try
  End Sub


  ''' <summary>
  ''' Merges optional questionnaire data into m_dtQuestionnaire, rebuilds the pages table, then
  ''' copies saved UserSettings into the controls. It is called from OnLoad with Nothing and after
  ''' the Advanced dialog with its tables.
  ''' </summary>
  Private Sub LoadMainFormUserSettings(ByVal dtQuestionnaire As DataTable, ByVal dtQuestionnaireDropDown As DataTable)
    Dim iIndex As Int32
    Dim iYear As Int32
    Dim iMonth As Int32
    Dim iDay As Int32

    Trace.WriteLine("frmAgentBuilderWizard.LoadMainFormUserSettings")
    Try
      ' Rows are matched by FieldID, and a row is updated only when exactly one incoming row
      ' matches; zero or several matches are traced and leave the row as it was. FieldID is cast
      ' to Int16, so a larger ID throws and ends the merge in the catch below.
      If Not dtQuestionnaire Is Nothing Then
        Try
          Dim drPage As DataRow
          For Each drPage In m_dtQuestionnaire.Rows
            If drPage.IsNull("FieldID") Then
              ' Dont bother checking these as there is nothing to hook on
            Else
              Dim sID As Int16 = CType(drPage("FieldID"), Int16)
              Dim drFields() As DataRow = dtQuestionnaire.Select("FieldID = " & sID)
              If drFields.Length = 1 Then
                ' A field given PageNo 2 by the dialog, for example, leaves the available grid,
                ' whose view only shows PageNo 0.
                drPage("PageNo") = drFields(0)("PageNo")
                drPage("PageName") = drFields(0)("PageName")
                drPage("FieldOrder") = drFields(0)("FieldOrder")
                drPage("HelpComment") = drFields(0)("HelpComment")
                drPage("ReadOnlyFlag") = drFields(0)("ReadOnlyFlag")
                drPage("SpecifyOnlyFlag") = drFields(0)("SpecifyOnlyFlag")
                drPage("AutoDropFlag") = drFields(0)("AutoDropFlag")
                drPage("PickOnlyFlag") = drFields(0)("PickOnlyFlag")
                drPage("RequiredFlag") = drFields(0)("RequiredFlag")
              Else
                Trace.WriteLine("frmAgentBuilderWizard.LoadMainFormUserSettings Failed to find match !!  " + CStr(drFields.Length))
              End If
            End If
          Next
          ' If AcceptChanges or an earlier step throws, the error is only traced, and rows already
          ' merged keep their new values.
          m_dtQuestionnaire.AcceptChanges()
        Catch ex As Exception
          ' We appear to get an error if we try to accept bad changes late 
          ' it just flags them as edit rather than add as the delete should not have been allowed
          ' Ignore it after debug log
          Trace.WriteLine("frmAgentBuilderWizard.LoadMainFormUserSettings Err " + ex.Message)
        End Try
      End If


      ' The dialog's table replaces the current one by reference.
      If Not (dtQuestionnaireDropDown Is Nothing) Then
        m_dtQuestionnaireDropDown = dtQuestionnaireDropDown
      End If


      '-- Create pages data table (will receive changed values at the end)
      '
      Try
        ' Page rows are taken from fields with PageNo above 0. The first field seen for each
        ' number names the page, so a later field on the same page with a different PageName is
        ' ignored.
        Dim drFields() As DataRow = m_dtQuestionnaire.Select("PageNo > 0", "PageNo")
        Dim drField As DataRow

        Dim iPageNo As Integer
        Dim sPageName As String
        Dim drSearch() As DataRow
        Dim drPage As DataRow

        ' Cleared on every call so a reload does not add duplicate pages.
        m_dtPages.Rows.Clear()
        For Each drField In drFields
          If drField.IsNull("PageNo") OrElse drField.IsNull("PageName") Then
          Else
            iPageNo = CType(drField("PageNo"), Integer)
            sPageName = CType(drField("PageName"), String)
            ' Fields with an empty page name do not create a page.
            If iPageNo > 0 AndAlso sPageName.Length > 0 Then
              drSearch = m_dtPages.Select("PageNo = " & iPageNo)
              If drSearch.Length = 0 Then
                drPage = m_dtPages.NewRow
                drPage("PageNo") = iPageNo
                drPage("PageName") = sPageName
                m_dtPages.Rows.Add(drPage)
              End If
            End If
          End If
        Next
        ' With no named pages, a default page 1 is added so the grid always has a row to select.
        If m_dtPages.Rows.Count = 0 Then
          ' Not got data yet - so add a default row ..
          drPage = m_dtPages.NewRow
          drPage("PageNo") = 1
          drPage("PageName") = "<Page 1>"
          m_dtPages.Rows.Add(drPage)
        End If

        ' Relies on grdPages being bound by OnLoad; a failure is only traced, and loading
        ' continues with the settings below.
        grdPages.Rows(0).Selected = True
      Catch ex As Exception
        ' Seems that grid stuff goes a bit odd if you do replace casaes are reloading the database
        Trace.WriteLine("frmAgentBuilderWizard.LoadMainFormUserSettings Err " + ex.Message)
      End Try

      ' ----- Get the settings
      If UserSettings.Agent_AuditLevel = Agent.AuditLevels.Full Then
        ' Any level other than Full falls back to the standard option and disables the full-audit
        ' frame.
        btnStandardFullFileScan.Checked = True
        fraFullAudit.Enabled = True
      Else
        btnStandard.Checked = True
        fraFullAudit.Enabled = False
      End If

      SetHardFreq(UserSettings.Agent_HardFreq)
      iIndex = UserSettings.Agent_HardEveryNDays
      ' Day counts outside 0 to 99 become 14; for example, 120 becomes 14, while 0 is kept.
      If iIndex < 0 Or iIndex > 99 Then
        iIndex = 14
      End If
      txtStdEveryDays.Text = iIndex

      ' The soft frequency's day count is checked the same way and goes into txtFullEveryDays.
      SetSoftFreq(UserSettings.Agent_SoftFreq)
      iIndex = UserSettings.Agent_SoftEveryNDays
      If iIndex < 0 Or iIndex > 99 Then
        iIndex = 14
      End If
      txtFullEveryDays.Text = iIndex

      chkUseAuditTrigger.Checked = UserSettings.Agent_AuditTrigger

      ' A 10-character string is read as yyyy?mm?dd: year from characters 0 to 3, month from 5 and
      ' 6, and day from 8 and 9, with the separators unchecked. Non-numeric parts make CInt throw
      ' into the outer catch, which skips the remaining settings. An impossible date such as month
      ' 13 is only logged, and any other length shows the current time.
      If UserSettings.Agent_StartDate.Length = 10 Then
        iYear = CInt(UserSettings.Agent_StartDate.Substring(0, 4))
        iMonth = CInt(UserSettings.Agent_StartDate.Substring(5, 2))
        iDay = CInt(UserSettings.Agent_StartDate.Substring(8, 2))
        Try
          dtStartDate.Value = New DateTime(iYear, iMonth, iDay)
        Catch ex As Exception
          Utils.LogError("frmAgentBuilderWizard.LoadMainFormUserSettings", ex, False)
        End Try
      Else
        dtStartDate.Value = Now
      End If
      ' The end date follows the same format and rules as the start date.
      If UserSettings.Agent_EndDate.Length = 10 Then
        iYear = CInt(UserSettings.Agent_EndDate.Substring(0, 4))
        iMonth = CInt(UserSettings.Agent_EndDate.Substring(5, 2))
        iDay = CInt(UserSettings.Agent_EndDate.Substring(8, 2))
        Try
          dtEndDate.Value = New DateTime(iYear, iMonth, iDay)
        Catch ex As Exception
          Utils.LogError("frmAgentBuilderWizard.LoadMainFormUserSettings", ex, False)
        End Try
      Else
        dtEndDate.Value = Now
      End If

      chkAuditMessage.Checked = UserSettings.Agent_AuditMessage

      txtAuditTitle.Text = UserSettings.Agent_AuditTitle
      txtAuditText.Text = UserSettings.Agent_AuditText
      ' Runs after the checkbox and both texts have been restored.
      EnableAuditMessage()

      chkQuestionnaire.Checked = UserSettings.Agent_Questionnaire

      iIndex = UserSettings.Agent_DataLocation
      ' The saved index is checked against the five items; out-of-range values select index 0.
      If iIndex < 0 Or iIndex > (cmbAuditDataLocation.Items.Count - 1) Then
        iIndex = 0
      End If
      cmbAuditDataLocation.SelectedIndex = iIndex
      ' Runs after the location index is set and before the folder and credential texts are
      ' restored.
      DataLocationChanged()

      ' These are restored last, so an exception earlier in this method leaves them unchanged.
      txtAuditDataLocation.Text = UserSettings.Agent_DataFolder
      txtAuditUserName.Text = UserSettings.Agent_UserName
      txtAuditPassword.Text = UserSettings.Agent_Password
      txtAgentFolder.Text = UserSettings.Agent_SaveFolder
    Catch ex As Exception
      ' Any failure is logged without a message box, and controls already set keep their values.
      Utils.LogError("frmAgentBuilderWizard.LoadMainFormUserSettings", ex, False)
    End Try
  End Sub


End Class
