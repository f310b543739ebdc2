Imports System.Data.SqlClient
Imports System.Diagnostics
Imports Microsoft.Win32
Imports WNet
Imports CommonRoutines
Imports System.DirectoryServices

Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports System.Globalization
Imports System.ComponentModel

''' <summary>
''' Form that loads every option from UserSettings on Load, lets the colour, logging, cleanup and
''' network controls be edited, and writes them all back only in btnOK_Click; Cancel writes nothing.
''' Each grid colour scheme lives in two places at once: m_dtColor holds one row per scheme with its
''' name, while the two colours are held only as the Appearance.BackColor of cells 0 and 1 of the
''' bound ColorGrid row at the same index.
''' </summary>
Public Class frmOptions

    ''' <summary>
    ''' Prefix for the method name given to LogError, producing names such as
    ''' "frmOptions.btnHelp_Click".
    ''' </summary>
    Private Const cMyClass As String = "frmOptions."  'Used for error handling

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Options table
    Public dtNetworkScanList As DataTable

    'Datatable for holding color settings
    Private m_dtColor As DataTable

    'Color setting
    Private m_SelectedColorRow As Integer = -1

    'Active colors
    Private m_ActiveMainColor As Color = New Color()
    ''' <summary>
    ''' Both active colours start as empty Color values. Load fills them from the saved active
    ''' scheme, SetActiveColor replaces them on every row activation, and
    ''' btnUpdateIPAddressList_Click passes them to the IP list dialog as its grid colours.
    ''' </summary>
    Private m_ActiveAltColor As Color = New Color()

    'Will be set if any network change has occured
    Private m_ScanNetworkChanged As Boolean = False
    ''' <summary>
    ''' Read by the caller after the dialog closes. It is True when OK found any scan-method or
    ''' Active Directory field different from its saved value, or when the IP address list dialog
    ''' returned OK; nothing in this class sets it back to False.
    ''' </summary>
    Public Property ScanNetworkChanged() As Boolean
        Get
            Return m_ScanNetworkChanged
        End Get
        Set(ByVal Value As Boolean)
            m_ScanNetworkChanged = Value
        End Set
    End Property

    '-------------------------------------------------------------------
    ' Cancel button
    '-------------------------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmOptions.btnCancel_Click")
        ' Nothing is written to UserSettings on this path, so every edit made in the dialog is
        ' dropped.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' Hiding rather than disposing leaves the form instance and its ScanNetworkChanged value
        ' readable by the caller.
        Me.Hide()
    End Sub

    '-------------------------------------------------------------------
    ' OK Button
    '-------------------------------------------------------------------
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Trace.WriteLine("frmOptions.btnOK_Click")

        Dim dr As DataRow
        Dim Cnt As Integer
        Dim sColors As String = Nothing   'Cell colors are Main color, Alt color name
        Dim CurrentTraceLevel As TraceLevel

        '------------------------------------------------------------
        'Build the color table
        '------------------------------------------------------------
        Cnt = 0

        ' Each scheme adds three fields, each ended by ";": name, main ARGB and alt ARGB. Two
        ' schemes therefore give six fields. The colours come from the grid row at position Cnt,
        ' which relies on the grid rows keeping the same order as the table rows.
        For Each dr In m_dtColor.Rows
            sColors &= CStr(dr(2)) & ";"  'Color name
            ' ToArgb formatted with "x8" gives eight lowercase hex digits including alpha. For
            ' example, ARGB 0xFF102030 becomes "ff102030", which Load parses back with
            ' NumberStyles.HexNumber.
            sColors &= ColorGrid.Rows(Cnt).Cells(0).Appearance.BackColor.ToArgb().ToString("x8") & ";"  'Main color
            sColors &= ColorGrid.Rows(Cnt).Cells(1).Appearance.BackColor.ToArgb().ToString("x8") & ";"  'Alternate color

            Cnt += 1
        Next

        '------------------------------------------------------------
        'Save parameters
        '------------------------------------------------------------
        UserSettings.Option_ColorSchemes = sColors
        ' The saved active scheme is a grid row index. Load reuses it to pick the starting row and
        ' falls back to row 0 when it is out of range.
        If ColorGrid.ActiveRow IsNot Nothing Then
            UserSettings.Option_ActiveColorScheme = CShort(ColorGrid.ActiveRow.Index)
        End If

        'Console logging settings
        CurrentTraceLevel = CType(lstTraceLevel.SelectedIndex, TraceLevel)
        'Log file name changed
        If UserSettings.TraceFile <> txtLogFileName.Text Then
            'Stop current logging
            TraceLevelChange(TraceLevel.Off)
            'Start new one if off is not selected
            If CurrentTraceLevel <> TraceLevel.Off AndAlso _
            txtLogFileName.Text.Length > 0 Then
                ' Logging is switched Off before the file name changes. It is started again at the
                ' chosen level, on the new file, only when a non-empty file name was entered.
                UserSettings.TraceFile = txtLogFileName.Text
                TraceLevelChange(CurrentTraceLevel)
            End If
            'setting still the same, check the trace level
        ElseIf UserSettings.TraceLevel <> CurrentTraceLevel Then
            ' With the same file name, TraceLevelChange runs only when the chosen level differs
            ' from the saved one, so pressing OK with nothing changed leaves logging alone.
            TraceLevelChange(CurrentTraceLevel)
        End If

        ' UserSettings is updated only after the comparisons above, so they still see the values
        ' from before this OK.
        UserSettings.TraceFile = txtLogFileName.Text
        UserSettings.TraceLevel = CType(lstTraceLevel.SelectedIndex, TraceLevel)
        UserSettings.AutoLoad_KeepImportLog = chkKeepAutoImportLog.Checked

        'Delete login records
        UserSettings.Option_DeleteLoginRecords = chkDeleteLoginRecords.Checked
        ' CShort is enough because the designer limits both numeric editors to 1 through 999 with
        ' MinValue and MaxValue.
        UserSettings.Option_DeleteLoginOlderThan = CShort(txtDeleteLoginNumDays.Value)
        UserSettings.Option_UpdatePrimaryLogin = chkUpdatePrimaryUserLogin.Checked
        UserSettings.Option_UpdatePrimaryForLast = CShort(txtUpdateLoginNumDays.Value)

        'Check if any network change
        If Not UserSettings.Option_UseNetBIOS = chkUseNetBIOS.Checked Then
            ' Each scan-method and Active Directory field is compared with its saved value before
            ' the assignments below overwrite it. Any difference sets the flag, and that includes
            ' a changed password.
            m_ScanNetworkChanged = True
        End If
        If Not UserSettings.Option_UseActiveDirectory = chkUseActiveDirectory.Checked Then
            m_ScanNetworkChanged = True
        End If
        If Not UserSettings.Option_UseNameIPAddressList = chkUseNameIPAddressList.Checked Then
            m_ScanNetworkChanged = True
        End If
        If Not UserSettings.Option_LDAP = txtLDAP.Text Then
            m_ScanNetworkChanged = True
        End If
        If Not UserSettings.Option_ADUserName = txtADUserName.Text Then
            m_ScanNetworkChanged = True
        End If
        If Not UserSettings.Option_ADPassword = txtADPassword.Text Then
            m_ScanNetworkChanged = True
        End If

        ' These are saved whether or not anything changed.
        UserSettings.Option_UseNetBIOS = chkUseNetBIOS.Checked
        UserSettings.Option_UseActiveDirectory = chkUseActiveDirectory.Checked
        UserSettings.Option_UseNameIPAddressList = chkUseNameIPAddressList.Checked
        UserSettings.Option_LDAP = txtLDAP.Text
        UserSettings.Option_ADUserName = txtADUserName.Text
        UserSettings.Option_ADPassword = txtADPassword.Text

        '------------------------------------------------------------
        'Close the form
        '------------------------------------------------------------
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' The OK result tells the caller to act on the saved settings and to read
        ' ScanNetworkChanged.
        Me.Hide()
    End Sub

    '-------------------------------------------------------------------
    ' Form is loading
    '-------------------------------------------------------------------
    Private Sub frmOptions_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles MyBase.Load

        'Setup colors
        Dim Index As Integer
        Dim ActiveColor As Integer

        Dim dr As DataRow

        Dim sTemp(-1) As String

        Dim sScheme As String      'Scheme name
        Dim iMainColor As Integer  'Main color name
        Dim iAltColor As Integer   'Alternate color name

        Dim ColorCount As Integer  'Color count

        Dim SchemeName As String
        Dim ThisAltColor As Color
        Dim ThisMainColor As Color
        Dim AsciiRow As Integer

        Trace.WriteLine("frmOptions.frmOptions_Load")
        'Disable the default tooltip that comes up when the text is longer than the column width
        ColorGrid.DisplayLayout.Override.TipStyleScroll = TipStyle.Hide

        ' Read before the Try, so the Finally block can still clamp it and activate a row even
        ' when loading fails.
        ActiveColor = UserSettings.Option_ActiveColorScheme

        Try
            ' Any exception in this block, such as a malformed hex colour, is logged and skips
            ' every later step in it. Later schemes would then stay unloaded, and the network scan
            ' controls would keep their designer defaults.
            chkDeleteLoginRecords.Checked = UserSettings.Option_DeleteLoginRecords
            txtDeleteLoginNumDays.Value = UserSettings.Option_DeleteLoginOlderThan
            chkUpdatePrimaryUserLogin.Checked = UserSettings.Option_UpdatePrimaryLogin
            txtUpdateLoginNumDays.Value = UserSettings.Option_UpdatePrimaryForLast

            'Create the datatable that will hold the colors
            'Do this outside of load() to keep from having to reload it
            m_dtColor = New DataTable("Colors")
            ' Only column 2, the scheme name, is ever filled. The Main and Alt columns stay empty
            ' and serve as the two cells whose BackColor holds the colours.
            m_dtColor.Columns.Add("Main", Type.GetType("System.String"))
            m_dtColor.Columns.Add("Alt", Type.GetType("System.String"))
            m_dtColor.Columns.Add("Scheme Name", Type.GetType("System.String"))

            ' The table is bound before any rows are added, so each m_dtColor.Rows.Add creates the
            ' matching ColorGrid row, which the loop then colours by index.
            ColorGrid.DataSource = m_dtColor

            ' The stored string is a flat list of name;main;alt triples. Because OK ends every
            ' field with a separator, Split yields one extra empty item: "A;ff102030;ff405060;"
            ' gives four items, and the fourth is taken as a scheme name that never completes a
            ' row. An empty setting yields no rows at all.
            sTemp = UserSettings.Option_ColorSchemes.Split(";"c)

            SchemeName = ""
            iMainColor = 0
            iAltColor = 0

            AsciiRow = 0

            For Each sScheme In sTemp
                'Create a new row
                dr = m_dtColor.NewRow

                ' The item's position mod 3 gives its field within a triple. A row is added only
                ' on the third field, so an incomplete trailing triple adds nothing.
                Select Case AsciiRow Mod 3
                    Case 0
                        'Scheme name
                        SchemeName = sScheme
                    Case 1
                        'Main color is first column
                        iMainColor = Integer.Parse(sScheme, NumberStyles.HexNumber)
                    Case 2
                        'Alternate color is second column
                        iAltColor = Integer.Parse(sScheme, NumberStyles.HexNumber)

                        dr(2) = SchemeName

                        m_dtColor.Rows.Add(dr)

                        ' Integer division gives the row just added. For example, item 5 is the
                        ' third field of the second triple, so ColorCount = 5 \ 3 = 1.
                        ColorCount = AsciiRow \ 3

                        ' The first colour of the triple goes to cell 0 and the second to cell 1,
                        ' the same order in which OK writes them.
                        ThisAltColor = System.Drawing.Color.FromArgb(iMainColor)
                        ThisMainColor = System.Drawing.Color.FromArgb(iAltColor)

                        ColorGrid.Rows(ColorCount).Cells(0).Appearance.BackColor = ThisAltColor
                        ColorGrid.Rows(ColorCount).Cells(1).Appearance.BackColor = ThisMainColor
                        ' Only the saved active scheme's colours become the active pair here.
                        If ActiveColor = ColorCount Then
                            m_ActiveMainColor = ThisAltColor
                            m_ActiveAltColor = ThisMainColor
                        End If
                End Select

                AsciiRow += 1
            Next

            'Network scan method
            chkUseNetBIOS.Checked = UserSettings.Option_UseNetBIOS
            ' Setting Checked raises CheckedChanged when the value differs. That enables or
            ' disables the Active Directory fields and the Range button to match.
            chkUseActiveDirectory.Checked = UserSettings.Option_UseActiveDirectory
            chkUseNameIPAddressList.Checked = UserSettings.Option_UseNameIPAddressList

            'Network scan method - Active directory
            txtLDAP.Text = UserSettings.Option_LDAP
            txtADUserName.Text = UserSettings.Option_ADUserName
            txtADPassword.Text = UserSettings.Option_ADPassword

        Catch ex As Exception
            LogError(cMyClass & "frmOptions_Load", ex, False)
        Finally
            ' This runs even when loading failed, so the grid layout is always applied.
            ColorGrid.DisplayLayout.Bands(0).ColHeadersVisible = False
            'Default selection behavior
            ColorGrid.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
            ColorGrid.DisplayLayout.Bands(0).Columns(0).Width = 40
            ColorGrid.DisplayLayout.Bands(0).Columns(1).Width = 40

            If ColorGrid.Rows.Count > 0 Then
                ' A negative or out-of-range saved index falls back to the first row. For example,
                ' a saved 4 with three rows activates row 0. Activating the row raises
                ' BeforeRowActivate, which sets the active colours and enables Delete.
                If (ActiveColor > ColorGrid.Rows.Count - 1) Or _
                (ActiveColor < 0) Then
                    ActiveColor = 0
                End If

                ColorGrid.Rows(ActiveColor).Activate()
            End If
        End Try

        'Setup the log level options
        For Index = 0 To 4
            ' The five items are added in enum order, so they line up with TraceLevel values 0 to
            ' 4 (Off, Error, Warning, Info, Verbose). This lets the list index and the TraceLevel
            ' convert by a plain cast here and in OK.
            Dim TraceType As TraceLevel = CType(Index, TraceLevel)
            lstTraceLevel.Items.Add(TraceType.ToString)
        Next

        Dim CurrentTraceLevel As TraceLevel = UserSettings.TraceLevel
        Trace.WriteLine("frmOptions.frmOptions_Load Current trace level " & CurrentTraceLevel.ToString)

        ' Setting the index raises SelectedIndexChanged, which enables the log file box and the
        ' Browse button for any level above Off.
        lstTraceLevel.SelectedIndex = CInt(CurrentTraceLevel)
        txtLogFileName.Text = UserSettings.TraceFile

        chkKeepAutoImportLog.Checked = UserSettings.AutoLoad_KeepImportLog

    End Sub

    '-------------------------------------------------------------------
    'Add color scheme
    '-------------------------------------------------------------------
    Private Sub btnAddColorScheme_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles btnAddColorScheme.Click

        Dim MainColor As System.Drawing.Color
        Dim AltColor As System.Drawing.Color
        Dim NewRow As DataRow
        Dim RowCount As Integer

        ' The picker values are cast directly to Color. The table itself never stores them.
        MainColor = CType(picMainColor.Value, System.Drawing.Color)
        AltColor = CType(picAltColor.Value, System.Drawing.Color)

        NewRow = m_dtColor.NewRow

        'Add to the database
        RowCount = m_dtColor.Rows.Count

        NewRow(2) = txtColorSchemeName.Text
        ' The new grid row's index equals the row count taken before the Add. For example, with
        ' three schemes the new row is index 3, and its cells receive the two picker colours.
        m_dtColor.Rows.Add(NewRow)
        'Now put the colors into the new row
        'Columns are Main, alt
        ColorGrid.Rows(RowCount).Cells(0).Appearance.BackColor = MainColor
        ColorGrid.Rows(RowCount).Cells(1).Appearance.BackColor = AltColor

        Trace.WriteLine("Main color " & MainColor.Name & " Alt color " & AltColor.Name)

        'Clear out the color scheme name textbox
        txtColorSchemeName.Text = ""
    End Sub

    '-------------------------------------------------------------------
    ' Enable Adding a color to the grid
    '-------------------------------------------------------------------
    Private Sub txtColorSchemeName_ValueChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles txtColorSchemeName.ValueChanged

        ' Add stays disabled while the name box is empty. Clearing the box after an add disables
        ' the button again.
        If txtColorSchemeName.TextLength > 0 Then
            btnAddColorScheme.Enabled = True
        Else
            btnAddColorScheme.Enabled = False
        End If
    End Sub

    '---------------------------------
    ' Color grid before the cell has been activated
    '---------------------------------
    Private Sub ColorGrid_BeforeCellActivate( _
        ByVal sender As Object, _
        ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs _
    ) Handles ColorGrid.BeforeCellActivate
        'the row index of the active cell
        Dim Index As Integer = e.Cell.Row.Index

        Trace.WriteLine("frmOptions.ColorGrid_BeforeCellActivate Row " & CStr(Index))

        ' Cancelling the cell activation stops the colour cells from being entered. The row is
        ' selected instead and its colours become the active pair. Any exception here is
        ' swallowed.
        Try
            'Set active color
            SetActiveColor(Index)
            'Handle clicks over the color cell
            ColorGrid.Rows(Index).Selected = True
            e.Cancel = True
        Catch
        End Try
    End Sub

    '---------------------------------
    ' Color grid after selection has changed
    '---------------------------------
    Private Sub ColorGrid_AfterSelectChange( _
        ByVal sender As Object, _
        ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs _
    ) Handles ColorGrid.AfterSelectChange
        'Clear selected rows for multiselect
        'Otherwise multiple rows will be selected
        ColorGrid.Selected.Rows.Clear()
    End Sub

    '---------------------------------
    ' Color grid before row has been activated
    '---------------------------------
    Private Sub ColorGrid_BeforeRowActivate( _
        ByVal sender As Object, _
        ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs _
    ) Handles ColorGrid.BeforeRowActivate
        Dim Index As Integer = e.Row.Index

        ' Every row activation passes through here, including the ones Load and Delete trigger
        ' with Activate.
        Trace.WriteLine("frmOptions.ColorGrid_BeforeRowActivate Row " & CStr(Index))

        'Set active color based on selected row
        SetActiveColor(Index)
        'Enable the delete button
        btnDeleteColorScheme.Enabled = True
    End Sub

    '---------------------------------
    ' Delete selected color
    '---------------------------------
    Private Sub btnDeleteColorScheme_Click( _
 ByVal sender As Object, _
 ByVal e As System.EventArgs) Handles btnDeleteColorScheme.Click

        ' A value of -1 means no row has been activated since the last delete, so the click does
        ' nothing.
        If Not m_SelectedColorRow = -1 Then
            'Always keep at least 1 row
            If m_dtColor.Rows.Count <= 1 Then
                ' With one scheme left, the delete is refused and a message is shown, so this
                ' button never empties the list.
                Dim ErrorDialog As New frmShowMessage
                ErrorDialog.Text = "There must be at least one!!"
                ErrorDialog.ShowDialog()
                Exit Sub
            End If

            'Delete the current row selected
            m_dtColor.Rows(m_SelectedColorRow).Delete()

            'Force the background colors to default
            SetActiveColor(-1)

            'Disable the delete button
            btnDeleteColorScheme.Enabled = False
            'Select the top row
            If m_dtColor.Rows.Count > 0 Then
                ' Deleting requires at least two rows beforehand, so row 0 exists here. Activating
                ' it makes it the selected scheme and re-enables Delete through BeforeRowActivate.
                ColorGrid.Rows(0).Activate()
            End If
        End If
    End Sub

    '---------------------------------
    ' Calculate the active color scheme
    '---------------------------------
    Private Sub SetActiveColor(ByVal Index As Integer)
        ' An index past the last row becomes -1, which clears both active colours to empty Color
        ' values. For example, with three rows, Index 3 becomes -1. m_SelectedColorRow always
        ' takes the adjusted index, so Delete acts on the row last passed here.
        Trace.WriteLine("frmOptions.SetActiveColor Index " & CStr(Index))

        If Index > ColorGrid.Rows.Count - 1 Then
            Index = -1
        End If

        Me.m_SelectedColorRow = Index
        If Index = -1 Then
            m_ActiveMainColor = New Color()
            m_ActiveAltColor = New Color()
        Else
            m_ActiveMainColor = ColorGrid.Rows(Index).Cells(0).Appearance.BackColor
            m_ActiveAltColor = ColorGrid.Rows(Index).Cells(1).Appearance.BackColor
        End If
    End Sub

    '---------------------------------
    ' Log file browse
    '---------------------------------
    Private Sub btnLogFileBrowse_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles btnLogFileBrowse.Click

        Dim FilePath As New OpenFileDialog()
        Dim Result As DialogResult

        ' CheckFileExists is False so that a new log file name can be chosen, while
        ' CheckPathExists still requires its folder to exist. RestoreDirectory puts the process's
        ' current directory back after the dialog closes.
        FilePath.InitialDirectory = UserSettings.UserBase
        FilePath.ValidateNames = True
        FilePath.CheckPathExists = True
        FilePath.CheckFileExists = False
        FilePath.Filter = "log Files|*.log"
        FilePath.RestoreDirectory = True

        Result = FilePath.ShowDialog()

        If Result = Windows.Forms.DialogResult.OK Then
            ' Only the text box changes here; the new file name takes effect in btnOK_Click.
            txtLogFileName.Text = FilePath.FileName
        End If
    End Sub

    Private Sub lstTraceLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTraceLevel.SelectedIndexChanged
        ' Index 0 is TraceLevel.Off, which needs no log file.
        If lstTraceLevel.SelectedIndex = 0 Then
            txtLogFileName.Enabled = False
            btnLogFileBrowse.Enabled = False
        Else
            txtLogFileName.Enabled = True
            btnLogFileBrowse.Enabled = True
        End If
    End Sub

    '-------------------------------------------------------------------
    ' Help button
    '-------------------------------------------------------------------
    Private Sub btnHelp_Click( _
ByVal sender As Object, _
ByVal e As System.EventArgs) Handles btnHelp.Click

        Trace.WriteLine("frmOptions.btnHelp_Click")
        Try
            ' A failure to open the help file is logged rather than raised.
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    '-------------------------------------------------------------------
    ' F1 Help
    '-------------------------------------------------------------------
    Private Sub frmOptions_KeyDown( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' F1 reaches the form before the focused control because the designer sets KeyPreview.
        If e.KeyCode = Windows.Forms.Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmOptions_KeyDown", ex, False)
            End Try

        End If

    End Sub

    '---------------------------------------------------------------------
    ' Spin button clicked for # of days to delete login data
    '---------------------------------------------------------------------
    Private Sub txtDeleteLoginNumDays_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtDeleteLoginNumDays.EditorSpinButtonClick
        Dim Days As Integer
        Dim iDayMax As Integer
        Dim iDayMin As Integer

        Trace.WriteLine("frmOptions.txtDeleteLoginNumDays_EditorSpinButtonClick")

        Days = CInt(txtDeleteLoginNumDays.Value)
        iDayMax = CInt(txtDeleteLoginNumDays.MaxValue)
        iDayMin = CInt(txtDeleteLoginNumDays.MinValue)

        ' Button type 0 steps down and type 1 steps up. Each step is clamped to the editor's
        ' MinValue and MaxValue, which the designer sets to 1 and 999; at 1, a step down leaves
        ' the value at 1.
        Select Case e.ButtonType
            Case CType(0, Infragistics.Win.UltraWinEditors.SpinButtonItem)
                If Days > iDayMin Then
                    Days -= 1
                End If
            Case CType(1, Infragistics.Win.UltraWinEditors.SpinButtonItem)
                If Days < iDayMax Then
                    Days += 1
                End If
        End Select

        txtDeleteLoginNumDays.Value = Days
    End Sub

    '---------------------------------------------------------------------
    ' Spin button clicked for # of days to update login data
    '---------------------------------------------------------------------
    Private Sub txtUpdateLoginNumDays_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtUpdateLoginNumDays.EditorSpinButtonClick
        Dim Days As Integer
        Dim iDayMax As Integer
        Dim iDayMin As Integer

        Trace.WriteLine("frmOptions.txtUpdateLoginNumDays_EditorSpinButtonClick")

        Days = CInt(txtUpdateLoginNumDays.Value)
        iDayMax = CInt(txtUpdateLoginNumDays.MaxValue)
        iDayMin = CInt(txtUpdateLoginNumDays.MinValue)

        ' This uses the same clamped stepping as the delete-days editor.
        Select Case e.ButtonType
            Case CType(0, Infragistics.Win.UltraWinEditors.SpinButtonItem)
                If Days > iDayMin Then
                    Days -= 1
                End If
            Case CType(1, Infragistics.Win.UltraWinEditors.SpinButtonItem)
                If Days < iDayMax Then
                    Days += 1
                End If
        End Select

        txtUpdateLoginNumDays.Value = Days
    End Sub

    '------------------
    ' Use active directory
    '------------------
    Private Sub chkUseActiveDirectory_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseActiveDirectory.CheckedChanged
        Trace.WriteLine("frmOptions.chkUseActiveDirectory_CheckedChanged")

        Try
            ' The group box and its three text boxes are toggled together. Disabled fields are
            ' still saved by OK with whatever text they hold.
            If chkUseActiveDirectory.Checked Then
                grpActiveDirectory.Enabled = True 'Groupbox
                txtADUserName.Enabled = True
                txtADPassword.Enabled = True
                txtLDAP.Enabled = True
            Else
                grpActiveDirectory.Enabled = False
                txtADUserName.Enabled = False
                txtADPassword.Enabled = False
                txtLDAP.Enabled = False
            End If
        Catch ex As Exception
            LogError(cMyClass & "chkUseActiveDirectory_CheckedChanged", ex, False)
        End Try
    End Sub

    '-------------------------------------
    ' Use IP address list
    '-------------------------------------
    Private Sub chkUseNameIPAddressList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseNameIPAddressList.CheckedChanged

        Trace.WriteLine("frmOptions.chkUseNameIPAddressList_CheckedChanged")

        Try
            ' The Range button is usable only while IP address list scanning is ticked.
            If chkUseNameIPAddressList.Checked Then
                btnUpdateIPAddressList.Enabled = True
            Else
                btnUpdateIPAddressList.Enabled = False
            End If
        Catch ex As Exception
            LogError(cMyClass & "chkUseNameIPAddressList_CheckedChanged", ex, False)
        End Try
    End Sub

    '---------------------------------------------------------------------
    ' Show network list
    '---------------------------------------------------------------------
    Private Sub btnUpdateIPAddressList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateIPAddressList.Click
        Dim IPAddressDialog As frmIPAddressToScan

        Trace.WriteLine("frmOptions.btnUpdateIPAddressList_Click")

        Try
            IPAddressDialog = New frmIPAddressToScan()
            ' dtNetworkScanList is assigned nowhere in this class, so the dialog receives whatever
            ' the caller put there, along with the active scheme colours for its grid.
            IPAddressDialog.dtNetworkScanList = dtNetworkScanList
            IPAddressDialog.MainGridColor = m_ActiveMainColor
            IPAddressDialog.AltGridColor = m_ActiveAltColor

            IPAddressDialog.ShowDialog(Me)
            ' An OK from that dialog sets the flag even if this options dialog is later cancelled,
            ' because nothing resets it.
            If IPAddressDialog.DialogResult = Windows.Forms.DialogResult.OK Then
                m_ScanNetworkChanged = True
            End If
            IPAddressDialog.Dispose()
        Catch ex As Exception
            LogError(cMyClass & "btnUpdateIPAddressList_Click", ex, False)
        End Try
    End Sub

End Class
