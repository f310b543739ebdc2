Partial Public Class frmAgentConfig

    ''' <summary>
    ''' Class-name prefix joined to a method name to label entries written by Utils.LogError, as in
    ''' the F1 handler below.
    ''' </summary>
    Private Const cMyClass As String = "frmAgentConfig."

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

  ''' <summary>
  ''' KeyPreview is set on the form, so these keys reach this handler before the list box sees them;
  ''' in KeyPress, Ctrl+A arrives as character 1 and Ctrl+C as character 3.
  ''' </summary>
  Private Sub frmAgentConfig_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
    Dim liLoop As Integer
    Dim lsBuff As String = Nothing
    Select Case e.KeyChar
      Case Chr(1)
        Trace.WriteLine("Control A")
        ' Ctrl+A selects every row one by one; the list's MultiExtended selection mode is what
        ' lets all of them stay selected together.
        For liLoop = 0 To lstAudit.Items.Count - 1
          lstAudit.SetSelected(liLoop, True)
        Next
        ' Marking the key handled stops the list box from also acting on the same keystroke.
        e.Handled = True
      Case Chr(3)
        Trace.WriteLine("Control C")
        ' Selected rows are joined in index order, each followed by a new line, so copying rows 2
        ' and 5 gives "row2" & vbNewLine & "row5" & vbNewLine.
        For Each liLoop In lstAudit.SelectedIndices
          lsBuff &= CStr(lstAudit.Items(liLoop)) & vbNewLine
        Next
        ' With nothing selected the buffer stays Nothing, and the clipboard keeps its previous
        ' contents.
        If lsBuff IsNot Nothing Then
          Clipboard.SetDataObject(lsBuff)
        End If
        e.Handled = True
    End Select
  End Sub

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Trace.WriteLine("frmAgentConfig.btnCancel_Click")
    ' Close only hides the form and reports Cancel, so the same instance and its listing can be
    ' shown again.
    Me.DialogResult = DialogResult.Cancel
    Me.Hide()
  End Sub

  Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
    Trace.WriteLine("frmAgentConfig.btnBrowse_Click")
    ' Browse runs the whole read again; picking a new file replaces the listing, while cancelling
    ' leaves it as it was.
    ReadAgentConfig()
  End Sub

  ''' <summary>
  ''' Asks for an agent executable, has Agent.ReadConfig load its settings, then writes them to
  ''' lstAudit as one text row per setting, section by section. Any exception stops the listing and
  ''' appends the message after the rows already written.
  ''' </summary>
  Public Sub ReadAgentConfig()
    Dim lAgent As New Agent
    Dim lFreq As Agent.AuditFrequency
    Dim llIdx As Integer
    Dim lldIdx As Integer

    Try

      Dim ldlg As New OpenFileDialog
      Dim lq As Agent.QuestionItems
      Dim lsStr As String
      Dim lsItem As String
      Dim larSplit() As String
      Dim lfct As Agent.FileCaptureTypes

      ' Only an existing file with a valid name and an .exe extension can be chosen.
      ldlg.ValidateNames = True
      ldlg.CheckPathExists = True
      ldlg.CheckFileExists = True
      ldlg.RestoreDirectory = True
      ldlg.Filter = "exe Files|*.exe"
      ldlg.RestoreDirectory = True
      ' Cancelling returns before the list is cleared, so an earlier listing survives.
      If ldlg.ShowDialog <> DialogResult.OK Then
        Exit Sub
      End If

      '----------------------------------------------------------------------------
      ' start the dump.
      '----------------------------------------------------------------------------
      lstAudit.Items.Clear()
      lstAudit.Items.Add("")
      lstAudit.Items.Add("Audit summary for '" & ldlg.FileName & "'")
      lstAudit.Items.Add("")
      ' When no settings can be read, the list holds only the header and the failure line.
      If lAgent.ReadConfig(ldlg.FileName) = False Then
        lstAudit.Items.Add("Failed to find configuration!")
        Exit Sub
      End If

      lstAudit.Items.Add("PRF Generation = " & CInt(lAgent.Generation))
      lstAudit.Items.Add("")
      lsStr = ""
      ' A level other than Full or Standard leaves the text empty, giving "Audit Level = ".
      Select Case lAgent.AuditLevel
        Case Agent.AuditLevels.Full
          lsStr = "Hardware & Software"
        Case Agent.AuditLevels.Standard
          lsStr = "Hardware"
      End Select
      lstAudit.Items.Add("Audit Level = " & lsStr)

      lsStr = ""
      Select Case lAgent.DefaultIDType
        Case Agent.IDType.UniqueNumber
          lsStr = "Unique Number"
        Case Agent.IDType.UseNodeAddress
          lsStr = "Use Node Address"
        Case Agent.IDType.UseComputerName
          lsStr = "Use Domain (or Workgroup) / Computer Name"
      End Select
      lstAudit.Items.Add("Default Agent asset ID = " & lsStr)

      '------------------------------------------------------------------------------
      ' get the inventory file name, remove the trailing directory as this will put
      ' the result into confusion.
      '------------------------------------------------------------------------------
      lsStr = lAgent.InvFileName
      ' "\inventory.inv" is 14 characters, and EndsWith puts the last backslash exactly 14
      ' characters from the end, so Remove drops the file name and keeps the folder.
      ' "C:\Audits\inventory.inv" becomes "C:\Audits", and ".\inventory.inv" becomes ".". The
      ' match is case-sensitive, so other casings are shown unchanged.
      If lsStr.EndsWith("\inventory.inv") = True Then
        llIdx = lsStr.LastIndexOf("\")
        ' A backslash at position 0 means there is no folder part, so the value is left as it is.
        If llIdx > 0 Then
          lsStr = lsStr.Remove(llIdx, 14)
        End If
      End If

      ' "." is the remaining folder when the name was relative to the agent's own folder.
      If lsStr = "." Then
        lstAudit.Items.Add("Audit saved to :- agent folder")
      Else
        lstAudit.Items.Add("Audit saved to :- '" & lsStr & "'")
      End If

      lstAudit.Items.Add("")
      lstAudit.Items.Add("Use WMI = " & CStr(lAgent.WMIDetection) & ", Use Non-WMI = " & CStr(lAgent.NonWMIDectection))
      lstAudit.Items.Add("Retry attempts = " & CStr(lAgent.RetryAttempts) & ", retry time out = " & CStr(lAgent.RetryTimeout))

      lstAudit.Items.Add("")
      lstAudit.Items.Add("Audit Message '" & lAgent.AuditMessage & "' Title '" & lAgent.ConsoleTitle & "' Enabled = " & CStr(lAgent.EnableAuditMessage))
      lstAudit.Items.Add("")

      '----------------------------------------------------------------------------
      ' Can we do the active asset id reset
      '----------------------------------------------------------------------------
      lstAudit.Items.Add("Active Asset ID Reset = " & CStr(lAgent.ActivateAssetIDReset))

      lstAudit.Items.Add("Audit start date '" & lAgent.AuditStartDate & "'")
      lstAudit.Items.Add("Audit end date   '" & lAgent.AuditEndDate & "'")
      lstAudit.Items.Add("")

      lFreq = lAgent.HardFrequency
      lsStr = "Hardware Frequency: "
      Select Case lFreq
        Case Agent.AuditFrequency.Always
          lsStr = "Always"
        Case Agent.AuditFrequency.Daily
          lsStr = "Daily"
        Case Agent.AuditFrequency.EveryNDays
          ' Only the EveryNDays schedule carries a count, which is appended, so 7 days shows
          ' "EveryNDays 7".
          lsStr = "EveryNDays " & CStr(lAgent.HWEveryNdays)
        Case Agent.AuditFrequency.OnceOnly
          lsStr = "OnceOnly"
        Case Agent.AuditFrequency.Weekly
          lsStr = "Weekly"
      End Select
      lstAudit.Items.Add("Hardware Frequency = " & lsStr)

      lFreq = lAgent.SoftFrequency
      lsStr = "Software Rrequency: "
      Select Case lFreq
        Case Agent.AuditFrequency.Always
          lsStr = "Always"
        Case Agent.AuditFrequency.Daily
          lsStr = "Daily"
        Case Agent.AuditFrequency.EveryNDays
          ' Same mapping as the hardware schedule, with the software day count.
          lsStr = "EveryNDays " & CStr(lAgent.SWEveryNDays)
        Case Agent.AuditFrequency.OnceOnly
          lsStr = "OnceOnly"
        Case Agent.AuditFrequency.Weekly
          lsStr = "Weekly"
      End Select
      lstAudit.Items.Add("Software Frequency = " & lsStr)

      '----------------------------------------------------------------------------
      ' dump file locations.
      '----------------------------------------------------------------------------
      lstAudit.Items.Add("")
      lstAudit.Items.Add("Capture file types :-")
      lstAudit.Items.Add("")

      ' The agent holds eight capture slots, numbered 0 to 7. A slot whose type is not Location,
      ' Path or Root is skipped, but its number is kept, so the output can show gaps such as [0]
      ' then [3].
      For llIdx = 0 To 7
        lfct = lAgent.CaptureFileType(llIdx)
        lsStr = ""
        Select Case lfct
          Case Agent.FileCaptureTypes.Location
            lsStr = "Location"
          Case Agent.FileCaptureTypes.Path
            lsStr = "Path"
          Case Agent.FileCaptureTypes.Root
            lsStr = "Root"
        End Select
        If lsStr.Length > 0 Then
          lstAudit.Items.Add("  [" & CStr(llIdx) & "] '" & lAgent.CaptureFile(llIdx) & "' " & lsStr & " '" & lAgent.CaptureFileLocation(llIdx) & "'")
        End If
      Next

      '----------------------------------------------------------------------------
      ' dump audited file names
      '----------------------------------------------------------------------------
      lstAudit.Items.Add("")
      lstAudit.Items.Add("Track files :-")
      lstAudit.Items.Add("")

      ' The tracked-file slots follow the same 0 to 7 numbering, and empty names are skipped
      ' without renumbering.
      For llIdx = 0 To 7
        lsStr = lAgent.TrackFile(llIdx)
        If lsStr.Length > 0 Then
          lstAudit.Items.Add("  [" & CStr(llIdx) & "] '" & lsStr & "'")
        End If
      Next

      '----------------------------------------------------------------------------
      ' Dump Questionnaire
      '----------------------------------------------------------------------------
      lstAudit.Items.Add("")
      lstAudit.Items.Add("EnableQuestionnaire = " & CStr(lAgent.EnableQuestionnaire))
      lstAudit.Items.Add("Questionnaire headings :-")
      lstAudit.Items.Add("")
      ' Headings are numbered from 0 in collection order; with none, a blank row stands in their
      ' place.
      If lAgent.PageHeadings.Count > 0 Then
        llIdx = 0
        For Each lsStr In lAgent.PageHeadings
          lstAudit.Items.Add("  [" & CStr(llIdx) & "] '" & lsStr & "'")
          llIdx += 1
        Next
      Else
        lstAudit.Items.Add("")
      End If

      lstAudit.Items.Add("")
      lstAudit.Items.Add("Questionnaire fields :-")
      llIdx = 0
      ' Each question becomes a block headed "Field [n]", with n counting from 0 in the order the
      ' collection returns the questions.
      For Each lq In lAgent.Questionnaire()
        lstAudit.Items.Add("")
        lstAudit.Items.Add("Field [" & CStr(llIdx) & "]")

        lstAudit.Items.Add("  Id = '" & lq.Id & "'")
        lstAudit.Items.Add("  Page = '" & CInt(lq.Page) & "'")
        lstAudit.Items.Add("  Slot = '" & CInt(lq.Slot) & "'")
        lstAudit.Items.Add("  FieldName = '" & lq.FieldName & "'")
        lstAudit.Items.Add("  HelpString = '" & lq.HelpString & "'")
        lstAudit.Items.Add("  MaxLen = '" & CInt(lq.MaxLen) & "'")
        ' The raw option value is shown first, then a word for each bit set: a value of 10 has
        ' bits 2 and 8 and reads "Options = '10' Required PickOnly".
        lsStr = "  Options = '" & CStr(lq.Options) & "' "

        If (lq.Options And Agent.FieldReadOnly) > 0 Then
          lsStr &= "ReadOnly "
        End If
        If (lq.Options And Agent.FieldRequired) > 0 Then
          lsStr &= "Required "
        End If
        If (lq.Options And Agent.FieldAutoDrop) > 0 Then
          lsStr &= "AutoDrop "
        End If
        If (lq.Options And Agent.FieldPickOnly) > 0 Then
          lsStr &= "PickOnly "
        End If
        lstAudit.Items.Add(lsStr)

        ' The item list has its own counter, so the outer field numbering is not disturbed.
        lldIdx = 0
        For Each lsItem In lq.Itemlist
          lstAudit.Items.Add("    ItemList[" & CStr(lldIdx) & "] '" & lsItem & "'")
          lldIdx += 1
        Next
        llIdx += 1
      Next

      '----------------------------------------------------------------------------
      ' Dump what files were collected
      '----------------------------------------------------------------------------
      lstAudit.Items.Add("")
      lstAudit.Items.Add("Data collected :-")
      lstAudit.Items.Add("")
      ' Each flag tells whether that file property is gathered and is shown through CStr, so a
      ' Boolean reads True or False.
      lstAudit.Items.Add("  Magic = " & CStr(lAgent.GatherMagic))
      lstAudit.Items.Add("  File Path = " & CStr(lAgent.GatherFilePath))
      lstAudit.Items.Add("  File Size = " & CStr(lAgent.GatherFileSize))
      lstAudit.Items.Add("  File Version = " & CStr(lAgent.GatherFileVersion))
      lstAudit.Items.Add("  Original File Name = " & CStr(lAgent.GatherOriginalFileName))
      lstAudit.Items.Add("  Product Version = " & CStr(lAgent.GatherProductVersion))
      lstAudit.Items.Add("  Product Name = " & CStr(lAgent.GatherProductName))
      lstAudit.Items.Add("  Company Name = " & CStr(lAgent.GatherCompanyName))
      lstAudit.Items.Add("  Internal Name = " & CStr(lAgent.GatherInternalName))
      lstAudit.Items.Add("  Language ID = " & CStr(lAgent.GatherLanguageID))
      lstAudit.Items.Add("  Description = " & CStr(lAgent.GatherDescription))
      lstAudit.Items.Add("  EXE Type = " & CStr(lAgent.GatherEXEType))
      lstAudit.Items.Add("  Code Page = " & CStr(lAgent.GatherCodePage))
      lstAudit.Items.Add("  Create Time = " & CStr(lAgent.GatherCreateTime))
      lstAudit.Items.Add("  Last Access Time = " & CStr(lAgent.GatherLastAccessTime))
      lstAudit.Items.Add("  Last Write Time = " & CStr(lAgent.GatherLastWriteTime))

      '----------------------------------------------------------------------------
      ' Dump excluded files.
      '----------------------------------------------------------------------------
      lstAudit.Items.Add("")
      lstAudit.Items.Add("Excluded Files :-")
      lstAudit.Items.Add("")

      ' The exclusions are one comma-separated string. Empty pieces from doubled or trailing
      ' commas are dropped without using a number, so "a.exe,,b.exe," lists [0] 'a.exe' and [1]
      ' 'b.exe'.
      larSplit = lAgent.ExcludedFiles.Split(CChar(","))
      llIdx = 0
      For Each lsItem In larSplit
        If lsItem.Length > 0 Then
          lstAudit.Items.Add("  [" & CStr(llIdx) & "] '" & lsItem & "'")
          llIdx += 1
        End If
      Next

      '----------------------------------------------------------------------------
      ' Dump extentions we audit for.
      '----------------------------------------------------------------------------
      lstAudit.Items.Add("")
      lstAudit.Items.Add("File extentions to audit :-")
      lstAudit.Items.Add("")

      ' Extensions use the same comma splitting and numbering as the exclusions.
      larSplit = lAgent.FileExtentions.Split(CChar(","))
      llIdx = 0
      For Each lsItem In larSplit
        If lsItem.Length > 0 Then
          lstAudit.Items.Add("  [" & CStr(llIdx) & "] '" & lsItem & "'")
          llIdx += 1
        End If
      Next

      lstAudit.Items.Add("")
      ' Both settings show their flag together with the path, even when the flag is off.
      lstAudit.Items.Add("Generate log file? = " & CStr(lAgent.GenerateLog) & ", file name '" & lAgent.LogFilePath & "'")
      lstAudit.Items.Add("Specify ini file location = " & CStr(lAgent.UseUserIniPath) & ", Path '" & lAgent.UserIniPath & "'")

      '----------------------------------------------------------------------------
      ' Dump registry keys we audit for.
      '----------------------------------------------------------------------------
      lstAudit.Items.Add("")
      lstAudit.Items.Add("Software audit registry Keys :-")

      ' The registry key list uses the same comma splitting, with empty entries skipped.
      larSplit = lAgent.RegKeys.Split(CChar(","))
      llIdx = 0
      For Each lsItem In larSplit
        If lsItem.Length > 0 Then
          lstAudit.Items.Add("  [" & CStr(llIdx) & "] '" & lsItem & "'")
          llIdx += 1
        End If
      Next

      lstAudit.Items.Add("")
      ' Remote keys are read through a count and an indexed getter rather than a split string, and
      ' the count is read again on each call. With none, a single NONE row is written.
      If (lAgent.RemoteAuditKeysCount() > 0) Then
        lstAudit.Items.Add("Remote audit registry Keys :-")

        For llIdx = 0 To lAgent.RemoteAuditKeysCount() - 1
          lstAudit.Items.Add("  [" & CStr(llIdx) & "] '" & lAgent.GetRemoteAuditKey(llIdx) & "'")
        Next
      Else
        lstAudit.Items.Add("Remote audit registry Keys : NONE")

      End If

      lstAudit.Items.Add("")

    Catch lE As Exception
      lstAudit.Items.Add("")
      lstAudit.Items.Add("Error '" & lE.Message & "'")
      lstAudit.Items.Add("")
    End Try
  End Sub

  Private Sub frmAgentConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Loading the form opens the file picker straight away; cancelling it leaves an empty list
    ' until Browse is used.
    ReadAgentConfig()
  End Sub

  Private Sub frmAgentConfig_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    ' F1 is caught at form level through KeyPreview, so help opens whichever control has focus.
    If e.KeyCode = Keys.F1 Then
      Try
        Help.ShowHelp(Me, UserSettings.HelpFileName)
      Catch lE As Exception
        Const lsMessage As String = cMyClass & "frmAgentConfig_KeyDown"
        ' A failure to open help is only logged, under the "frmAgentConfig.frmAgentConfig_KeyDown"
        ' label, and is never shown to the user.
        Utils.LogError(lsMessage, lE, False)
      End Try
    End If
  End Sub
End Class
