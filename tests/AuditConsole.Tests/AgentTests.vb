' Each test builds a new Jet database through TestDatabase.NewJetDatabase and opens a DBAccess on
' UserSettings.DataBaseConnection. BuildAgent runs one complete wizard session and returns a Built
' record (database, agent folder, agent path, profile path and the messages shown), which the
' first two tests then read back. Every dialog is run through Answers.Answer with a lambda that
' shows the form, followed by the handlers for the forms and file choices it opens. Values are
' copied into locals inside those handlers and asserted only after ShowDialog has returned.
Imports System.Windows.Forms
Imports AuditConsole

' The agent builder wizard (Tools > Agent builder wizard) and the agent configuration view
' (Tools > Show agent's configuration), driven as a user drives them.
Public Class AgentTests
    <Fact>
    Public Sub WizardBuildsAnAgentAndItsSavedProfileLoadsAgain()
        Dim built As Built = BuildAgent()

        Assert.True(File.Exists(built.Agent))
        ' A plain copy of the Agents/Win32/agent32.exe template under AppBase would be exactly as
        ' long, so a strictly larger file shows the wizard wrote more than the template.
        Assert.True(New FileInfo(built.Agent).Length > New FileInfo(Path.Combine(UserSettings.AppBase, "Agents/Win32/agent32.exe")).Length)
        Assert.Contains("Agent created successfully", built.Messages)
        Assert.True(File.Exists(built.Profile))

        ' A later session loads the profile back into the wizard.
        UserSettings.Agent_SaveFolder = ""
        ' These stay Nothing unless the wizard handler runs, so a handler that never ran fails the
        ' asserts below rather than passing them.
        Dim folder As String = Nothing
        Dim fields As String() = Nothing
        Dim secondPage As String() = Nothing
        Dim wizard As New frmAgentBuilderWizard
        wizard.db = built.Db
        ' The load button asks for a file, and ChoosingFile supplies the profile BuildAgent saved
        ' as that choice.
        Answers.Answer(Sub() wizard.ShowDialog(),
                       Answers.ChoosingFile(built.Profile),
                       Answers.With(Of frmAgentBuilderWizard)(Sub(w)
                                                                  w.btnLoadSavedProfile.PerformClick()
                                                                  folder = w.txtAgentFolder.Text
                                                                  ' Tab 2 is the page holding the questionnaire, the
                                                                  ' same tab BuildAgent filled, and it opens showing
                                                                  ' the first page's fields.
                                                                  w.UltraTabControl1.Tabs(2).Selected = True
                                                                  fields = Labels(w.grdSelectedFields)
                                                                  ' A click on the second page's name (column 1) shows that page's fields.
                                                                  Answers.ClickCell(w.grdPages, 1, 1)
                                                                  secondPage = Labels(w.grdSelectedFields)
                                                                  ' Cancel closes the wizard without finishing, so
                                                                  ' loading the profile builds no second agent.
                                                                  w.btnCancel.PerformClick()
                                                              End Sub))
        built.Db.Shutdown()

        Assert.Equal(built.Folder, folder)
        ' Assert.Equal on arrays compares item by item, so the fields must come back in the order
        ' AddField added them.
        Assert.Equal({"Building", "Department"}, fields)
        ' BuildAgent never chose fields for the second page, so only this one label is required,
        ' and other labels may appear alongside it.
        Assert.Contains("UDField01", secondPage)
    End Sub

    <Fact>
    Public Sub ConfigurationViewShowsTheSettingsReadBackFromTheBuiltAgent()
        Dim built As Built = BuildAgent()
        ' The database can be shut down at once because the configuration view is given no db and
        ' reads everything from the agent file chosen below.
        built.Db.Shutdown()

        Dim listing As String() = Nothing
        Dim view As New frmAgentConfig
        ' The With handler also receives a condition that lstAudit holds items, which ties it to
        ' the view after it has read the agent.
        Answers.Answer(Sub() view.ShowDialog(),
                       Answers.ChoosingFile(built.Agent),
                       Answers.With(Of frmAgentConfig)(Sub(c)
                                                           listing = c.lstAudit.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray()
                                                           c.btnClose.PerformClick()
                                                       End Sub, Function(c) c.lstAudit.Items.Count > 0))

        ' Each expected line maps back to a choice made in BuildAgent: rbtnStdDaily gives Daily,
        ' chkQuestionnaire gives True, and the two AddField calls give the two FieldName lines.
        Assert.Contains("Hardware Frequency = Daily", listing)
        Assert.Contains("EnableQuestionnaire = True", listing)
        Assert.Contains("  FieldName = 'Building'", listing)
        Assert.Contains("  FieldName = 'Department'", listing)
        Assert.Contains("Remote audit registry Keys :-", listing)
        ' The key typed into row 0 as SOFTWARE\galnoFen with value Version comes back as entry [0]
        ' under LocalMachine.
        Assert.Contains("  [0] 'LocalMachine\SOFTWARE\galnoFen\Version'", listing)
        ' Any listed line starting with Error fails the test, even when every expected setting is
        ' present.
        Assert.DoesNotContain(listing, Function(l) l.StartsWith("Error"))
    End Sub

    <Fact>
    Public Sub WizardRefusesToGoOnWithAnEmptyRequiredField()
        ' BuildAgent is not used here, because this test must stop the wizard before any agent is
        ' built.
        TestDatabase.NewJetDatabase()
        Dim db As DBAccess = OpenDatabase()
        ' Starting at True means the assert can only pass if the advanced handler really ran and
        ' found OK disabled.
        Dim keyAccepted As Boolean = True
        Dim messages As New List(Of String)
        Dim wizard As New frmAgentBuilderWizard
        wizard.db = db
        Dim result As DialogResult = DialogResult.None
        ' The frmAdvanced handler answers the dialog that the wizard's Advanced button opens, and
        ' the frmShowMessage handler records every message shown during the session.
        Answers.Answer(Sub() result = wizard.ShowDialog(),
                       Answers.With(Of frmAdvanced)(Sub(a)
                                                        ShowKeysTab(a)
                                                        a.chkCollectRemoteAuditRegistryKeysData.Checked = True
                                                        a.btnAddRemoteRegKey.PerformClick()
                                                        Answers.TypeInCell(a.ugdRemoteAuditRegistryKeys, 0, 1, "SOFTWARE\galnoFen")
                                                        ' The key's value is left empty.
                                                        keyAccepted = a.btnOK.Enabled
                                                        ' Cancel discards the half-filled key row, so it
                                                        ' plays no part in the Finish attempt that follows.
                                                        a.btnCancel.PerformClick()
                                                    End Sub),
                       Answers.With(Of frmShowMessage)(Sub(m)
                                                           messages.Add(m.lblMessage.Text)
                                                           ' Setting DialogResult closes the message form so
                                                           ' the wizard can continue.
                                                           m.DialogResult = DialogResult.OK
                                                       End Sub),
                       Answers.With(Of frmAgentBuilderWizard)(Sub(w)
                                                                  w.btnAdvanced.PerformClick()
                                                                  ' Finish with no folder for the agent.
                                                                  w.UltraTabControl1.Tabs(0).Selected = True
                                                                  w.txtAgentFolder.Text = ""
                                                                  ' With an empty folder, Finish only shows its
                                                                  ' message and leaves the wizard open, so Cancel is
                                                                  ' still needed; that is why the result below is
                                                                  ' Cancel and not OK.
                                                                  w.btnFinish.PerformClick()
                                                                  w.btnCancel.PerformClick()
                                                              End Sub))
        db.Shutdown()

        Assert.False(keyAccepted)
        ' Exactly one message shows that the advanced dialog raised none and Finish raised one.
        Assert.Equal({"Must specify folder to save agent to !"}, messages)
        Assert.Equal(DialogResult.Cancel, result)
    End Sub

#Region "Helpers"

    ''' <summary>
    ''' Db is left open by BuildAgent, and every caller shuts it down. Messages is created here so
    ''' the message handler can add to it right away.
    ''' </summary>
    Private Class Built
        Public Db As DBAccess
        Public Folder As String
        Public Agent As String
        Public Profile As String
        Public Messages As New List(Of String)
    End Class

    ''' <summary>
    ''' An agent built by the wizard on a new database as a user builds it: a daily audit, a
    ''' questionnaire of two fields, a registry key to collect, the profile saved, then Finish.
    ''' </summary>
    Private Shared Function BuildAgent() As Built
        TestDatabase.NewJetDatabase()
        Dim built As New Built
        built.Db = OpenDatabase()
        ' The agent folder and the profiles folder are created in advance, and the agent and
        ' profile paths are fixed so the tests can find both files after the wizard closes.
        built.Folder = Path.Combine(UserSettings.UserBase, "agent")
        Directory.CreateDirectory(built.Folder)
        Directory.CreateDirectory(Path.Combine(UserSettings.UserBase, "AgentProfiles"))
        built.Agent = Path.Combine(built.Folder, "agent32.exe")
        built.Profile = Path.Combine(UserSettings.UserBase, "AgentProfiles", "daily.xml")

        Dim wizard As New frmAgentBuilderWizard
        wizard.db = built.Db
        Dim result As DialogResult = DialogResult.None
        ' The wizard handler performs the whole sequence. The other arguments cover what its
        ' buttons open: Advanced opens frmAdvanced, Save profile asks for a file, and Finish shows
        ' a message.
        Answers.Answer(Sub() result = wizard.ShowDialog(),
            Answers.With(Of frmAgentBuilderWizard)(Sub(w)
                                                       ' Tab 4 holds rbtnStdDaily, tab 2 the questionnaire,
                                                       ' tab 5 the Advanced button and tab 0 the agent
                                                       ' folder.
                                                       w.UltraTabControl1.Tabs(4).Selected = True
                                                       w.rbtnStdDaily.Checked = True
                                                       w.UltraTabControl1.Tabs(2).Selected = True
                                                       w.chkQuestionnaire.Checked = True
                                                       ' Removing all fields first ensures the first page
                                                       ' ends up holding exactly Building and Department,
                                                       ' which the first test compares exactly.
                                                       w.btnRemoveAllFields.PerformClick()
                                                       AddField(w, "Building")
                                                       AddField(w, "Department")
                                                       w.UltraTabControl1.Tabs(5).Selected = True
                                                       w.btnAdvanced.PerformClick()
                                                       w.UltraTabControl1.Tabs(0).Selected = True
                                                       w.txtAgentFolder.Text = built.Folder
                                                       w.btnSaveAgentProfile.PerformClick()
                                                       w.btnFinish.PerformClick()
                                                   End Sub),
            Answers.With(Of frmAdvanced)(Sub(a)
                                             ShowKeysTab(a)
                                             a.chkCollectRemoteAuditRegistryKeysData.Checked = True
                                             a.btnAddRemoteRegKey.PerformClick()
                                             Answers.TypeInCell(a.ugdRemoteAuditRegistryKeys, 0, 1, "SOFTWARE\galnoFen")
                                             Answers.TypeInCell(a.ugdRemoteAuditRegistryKeys, 0, 2, "Version")
                                             ' UpdateData commits the grid's pending cell edits to
                                             ' its data, so the value typed last is kept when OK
                                             ' is clicked.
                                             a.ugdRemoteAuditRegistryKeys.UpdateData()
                                             a.btnOK.PerformClick()
                                         End Sub),
            Answers.ChoosingFile(built.Profile),
            Answers.With(Of frmShowMessage)(Sub(m)
                                                built.Messages.Add(m.lblMessage.Text)
                                                m.DialogResult = DialogResult.OK
                                            End Sub))
        ' Only Finish closing the wizard with OK counts as a successful build.
        Assert.Equal(DialogResult.OK, result)
        Return built
    End Function

    Private Shared Function OpenDatabase() As DBAccess
        Dim db As New DBAccess
        db.ConnectionString = UserSettings.DataBaseConnection
        Return db
    End Function

    ''' <summary>Picks the available field with this label and adds it to the selected page.</summary>
    Private Shared Sub AddField(ByVal w As frmAgentBuilderWizard, ByVal label As String)
        ' Every row whose FieldLabel matches is selected. If none matches, Add is clicked with no
        ' new selection.
        For Each row In w.grdAvailableFields.Rows
            If row.Cells("FieldLabel").Text = label Then row.Selected = True
        Next
        w.btnAddField.PerformClick()
    End Sub

    ''' <summary>
    ''' Labels are returned in the grid's row order, which is what the exact comparison in the first
    ''' test depends on.
    ''' </summary>
    Private Shared Function Labels(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid) As String()
        Dim all As New List(Of String)
        For Each row In grid.Rows
            all.Add(row.Cells("FieldLabel").Text)
        Next
        Return all.ToArray()
    End Function

    ''' <summary>
    ''' The tab is found by its Tag rather than its position, so reordering frmAdvanced's tabs does
    ''' not break the tests. If several tabs share the tag, the last one wins.
    ''' </summary>
    Private Shared Sub ShowKeysTab(ByVal a As frmAdvanced)
        For Each page As Infragistics.Win.UltraWinTabControl.UltraTab In a.UltraTabControl1.Tabs
            If CStr(page.Tag) = "RemoteAuditRegistryKey" Then page.Selected = True
        Next
    End Sub

#End Region
End Class
