Imports System.IO
Imports system.threading

''' <summary>
''' Form that lists audit files in a six-column table, counts their records and imports the chosen
''' files. All file and database work runs on one loader thread. UI handlers only set request flags
''' (m_RefreshInvFiles, m_CheckInvFiles, m_LoadInvFiles, m_StopRequested, m_threadShutdown) and
''' signal m_LoaderEvent. The thread acts on the flags in a fixed order on each pass and reports
''' back through Invoke-marshalled helpers and the LoadAsset events. The loader is a foreground
''' thread whose loop only ends on m_threadShutdown, so Shutdown or ShutdownDB has to run before
''' the process can exit.
''' </summary>
Public Class frmInventoryUpdate

    ''' <summary>
    ''' Prefix for every trace and log message, so each entry names this form and the method.
    ''' </summary>
    Const cMyClass = "frmInventoryUpdate."
    ''' <summary>
    ''' Captions for btnAutoOnOff. AutoLoaderStateChanged switches between the two to match
    ''' UserSettings.AutoLoad_RunState.
    ''' </summary>
    Const cAutoOn = "AUTO-ON"
    Const cAutoOff = "AUTO-OFF"

    ''' <summary>
    ''' Database object shared by the UI thread (ShutdownDB, the property getter) and the loader
    ''' thread. The loader imports through it, swaps its connection string and closes it after every
    ''' pass.
    ''' </summary>
    Private m_db As DBAccess
    Private m_hWnd As IntPtr
    ''' <summary>
    ''' Working copy of the auto mode that the loader thread reads. AutoLoaderStateChanged sets it,
    ''' and the thread clears it when the licence limit stops an import.
    ''' UserSettings.AutoLoad_RunState holds the saved choice.
    ''' </summary>
    Private m_AutoLoadRequired As Boolean = False 'true => run auto loader
    ''' <summary>
    ''' Request flags that LoaderThread reads and clears: count records of queued files, import
    ''' files, or rescan the folders. Each is set on the UI thread just before m_LoaderEvent.Set, so
    ''' the pass that the signal wakes sees it.
    ''' </summary>
    Private m_CheckInvFiles As Boolean = False
    Private m_LoadInvFiles As Boolean = False
    Private m_RefreshInvFiles As Boolean = False
    ''' <summary>
    ''' Set by the Stop button, or by the loader thread itself when the licence limit is hit. The
    ''' thread checks it after each file, clears it and ends the current run. While it is true,
    ''' EnableStart keeps both Start and Stop disabled.
    ''' </summary>
    Private m_StopRequested As Boolean = False
    Private m_LoaderThread As Thread
    ''' <summary>
    ''' Auto-reset event that wakes the loader thread from its 15 second wait. Several Set calls
    ''' before the thread waits again collapse into one wake-up; the flags still say what work is
    ''' pending.
    ''' </summary>
    Private m_LoaderEvent As New AutoResetEvent(False)
    ''' <summary>
    ''' When true, the loader thread leaves its loop at its next check. Only Shutdown and
    ''' ShutdownDB set it.
    ''' </summary>
    Private m_threadShutdown As Boolean = False
    ''' <summary>
    ''' True while the loader thread is inside a pass. During that time the grid click handler
    ''' refuses row toggles, so the queue and row indices do not change under the thread.
    ''' </summary>
    Private m_ThreadRunning As Boolean = False

    ' auto check variables
    Private m_Days As Integer
    ''' <summary>
    ''' Parts of the scheduled import interval, read from UserSettings in Initialize and from the
    ''' editors whenever auto mode is switched on, and combined into a TimeSpan. For example, 0
    ''' days, 1 hour and 30 minutes give a 90 minute cadence.
    ''' </summary>
    Private m_Hours As Integer
    Private m_Minutes As Integer
    ''' <summary>
    ''' Due time of the next scheduled import. The loader thread compares it with Now on every pass
    ''' and moves it on by the interval when it fires.
    ''' </summary>
    Private m_NextLoadTime As Date

    ' info about asset file currently being loaded
    Private m_Index As Integer
    ''' <summary>
    ''' Full path of the file the current LoadAsset works on. It is Nothing between files, and the
    ''' import loop relies on that so that only files actually loaded get deleted.
    ''' </summary>
    Private m_InvFileLoading As String
    ''' <summary>
    ''' Pending record-count checks. Row clicks and the Show button fill it on the UI thread, and
    ''' the loader thread drains it in order.
    ''' </summary>
    Private m_CheckInvQueue As New Queue

    ''' <summary>
    ''' Current loader object. A new one is made for each count check and once per import run; its
    ''' StatChanged and CountChanged events are handled further down.
    ''' </summary>
    Private WithEvents m_LoadAsset As LoadAsset
    ''' <summary>
    ''' Remembers whether the last All click checked every row, so a second click on a full
    ''' selection clears it instead.
    ''' </summary>
    Private m_AllLast As Boolean = False
    Private m_MainGridColor As System.Drawing.Color = New System.Drawing.Color()
    Private m_AltGridColor As New System.Drawing.Color()
    ''' <summary>
    ''' True while a single file is being checked or imported; exposed through IsLoadingAsset.
    ''' </summary>
    Private m_AssetLoadInProgress As Boolean
    ''' <summary>
    ''' Holds the "Files To Load" table bound to UltraGrid1. Its column order (0 Import?, 1 Records,
    ''' 2 Imported, 3 In Error, 4 File Name, 5 File Path) is what every Cells(n) and Rows(n)(n)
    ''' index in this class assumes.
    ''' </summary>
    Private m_dsFilesToLoad As DataSet
    ''' <summary>
    ''' Cumulative counts from the previous CountChanged event. They turn each event's running
    ''' totals into increments for the TOTAL boxes.
    ''' </summary>
    Private m_LastInErrorCount As Integer
    Private m_LastAssetCount As Integer
    ''' <summary>
    ''' Stops per-cell EnableStart calls while btnAll rewrites every checkbox.
    ''' </summary>
    Private m_SelectAllRunning As Boolean = False
    ''' <summary>
    ''' Decides whether the loader thread reads file names and checkboxes from the grid rows or
    ''' straight from the "Files To Load" table. It also decides whether the completion handlers may
    ''' write into grid cells.
    ''' </summary>
    Private m_GridAttachedToDataTable As Boolean = False

    ' new item to the thread
    Private m_NewDBConnection As String = Nothing

    ''' <summary>
    ''' Pairs a file path with the grid row it came from, so a count result is written to the row
    ''' that queued it.
    ''' </summary>
    Private Class QueueInfo
        Public Path As String
        Public Index As Integer
    End Class

    Public Delegate Sub DelegateSubNoArgs()
    Public Delegate Sub DelegateSubDataTable(ByVal dt As DataTable)

    ''' <summary>
    ''' Delegate types matching the methods that call themselves again through Control.Invoke when
    ''' entered from the loader thread.
    ''' </summary>
    Private Delegate Sub EnableSelectionInvoke()
    Private Delegate Sub EnableStartInvoke()
    Private Delegate Sub m_LoadAsset_CountChangedInvoke(ByVal sender As Object, ByVal e As LoadAssetCountEventArgs)
    Private Delegate Sub UpdateProgressInvoke(ByRef ProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar, ByVal SetValue As Boolean, ByVal Value As Integer)
    Private Delegate Sub UpdatePanelTextInvoke(ByRef StatusBar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar, ByVal Panel As String, ByVal Text As String)

    ''' <summary>
    ''' Builds the controls, then Initialize sets up the grid, reads the saved settings and starts
    ''' the loader thread. The thread is therefore already running before the form is first shown.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Initialize()

    End Sub

    ''' <summary>
    ''' The getter returns an empty string when there is no database object. The setter does not
    ''' touch m_db: it parks the value in m_NewDBConnection and wakes the loader thread, which
    ''' applies it at the top of its next pass. If m_db was never created, the setter does nothing.
    ''' </summary>
    Public Property DataBaseConnection() As String
        Get
            If m_db Is Nothing Then Return ""
            Return m_db.ConnectionString
        End Get
        Set(ByVal Value As String)
            If m_db IsNot Nothing Then
                Trace.WriteLine(cMyClass & "DataBaseConnection changed")
                m_NewDBConnection = Value

                ' start thread now to open new connection
                m_LoaderEvent.Set()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Window handle passed to each LoadAsset. It is also the target of the message posted when the
    ''' licence limit is reached while this form is hidden.
    ''' </summary>
    Public WriteOnly Property Main_hWnd() As IntPtr
        Set(ByVal Value As IntPtr)
            m_hWnd = Value
        End Set
    End Property

    ' set the colour used for the lines in the audit asset detail grid
    Public WriteOnly Property MainGridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            m_MainGridColor = Value
            ' Applied to the grid at once, so the colour can change after Initialize has already
            ' used the default.
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
        End Set
    End Property

    ' set the colour used for the lines in the audit asset detail grid
    Public WriteOnly Property AltGridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            m_AltGridColor = Value
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
        End Set
    End Property

    ''' <summary>
    ''' Lets the owner see whether the loader thread is in the middle of a file.
    ''' </summary>
    Public ReadOnly Property IsLoadingAsset() As Boolean
        Get
            Return m_AssetLoadInProgress
        End Get
    End Property

    ''' <summary>
    ''' Stops the loader thread and waits for it to leave, then commits pending work and shuts the
    ''' database down so the application can exit. It runs only if the loader thread was created,
    ''' and any exception is swallowed.
    ''' </summary>
    Public Sub ShutdownDB()
        Trace.WriteLine(cMyClass & "ShutdownDB Stopping db thread")
        If m_LoaderThread IsNot Nothing Then
            Try
                ' let the loader thread finish its current file and leave before the db is closed
                m_threadShutdown = True
                m_LoaderEvent.Set()
                While m_LoaderThread.IsAlive
                    Application.DoEvents()
                    Thread.Sleep(50)
                End While
                ' close db so that app can exit
                If m_db IsNot Nothing Then
                    Trace.WriteLine(cMyClass & "ShutdownDB db shutdown")
                    m_db.Commit()
                    m_db.Shutdown()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks the loader thread to stop: sets m_threadShutdown, wakes the thread, then blocks the
    ''' caller for two seconds to give it time to reach a check. The thread is not joined. If a file
    ''' is still loading after two seconds, the thread finishes that file and leaves at its next
    ''' check.
    ''' </summary>
    Public Sub Shutdown()
        Trace.WriteLine(cMyClass & "Shutdown Stopping worker thread")
        If m_LoaderThread IsNot Nothing Then
            Try
                m_threadShutdown = True
                Trace.WriteLine(cMyClass & "Shutdown Signal worker thread")

                ' wake the thread so that it sees the shutdown flag
                If m_LoaderEvent IsNot Nothing Then
                    m_LoaderEvent.Set()
                    ' so that the thread gets a chance to act on the flag
                    Thread.Sleep(2000)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        CloseMe()
    End Sub

    ''' <summary>
    ''' Saves the schedule, auto state and options to UserSettings, then hides the form rather than
    ''' closing it. The loader thread keeps running, so scheduled imports go on while the form is
    ''' hidden. A failure while saving is logged and does not stop the hide.
    ''' </summary>
    Private Sub CloseMe()
        Try
            Trace.WriteLine(cMyClass & "CloseMe")
            UserSettings.AutoLoad_Days = txtDays.Value
            UserSettings.AutoLoad_Hours = txtHours.Value
            UserSettings.Autoload_Minutes = txtMinutes.Value
            UserSettings.AutoLoad_RunState = m_AutoLoadRequired
            UserSettings.AutoLoad_DeleteFileAfterImport = chkDeleteFilesAfterImport.Checked
            UserSettings.AutoLoad_OverwriteManual = chkOverrideManualFields.Checked
        Catch ex As Exception
            Utils.LogError(cMyClass & "CloseMe", ex, False)
        End Try

        ' Gives an OK result to a caller using ShowDialog, even though the designer puts Cancel on
        ' btnClose.
        Me.DialogResult = DialogResult.OK
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Asks the loader thread to rescan the audit folders when the form loads, so the list is
    ''' filled without a user action.
    ''' </summary>
    Private Sub frmInventoryUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Trace.WriteLine(cMyClass & "frmInventoryUpdate_Load")
            m_RefreshInvFiles = True
            m_LoaderEvent.Set()
            Application.DoEvents()

        Catch ex As Exception
            Utils.LogError(cMyClass & "frmInventoryUpdate_Load", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the file table and binds it to the grid before any layout call that uses Bands(0) and
    ''' its Columns. It then restores the schedule and options from UserSettings and applies the
    ''' auto state. The loader thread starts last, so it sees all of this already set. Errors are
    ''' logged and leave the form without a running thread.
    ''' </summary>
    Private Sub Initialize()

        m_dsFilesToLoad = New DataSet

        ' define the file list shown in the dialogue
        Dim FilesToLoadTable As New DataTable("Files To Load")

        Try
            m_db = New DBAccess
            m_db.ConnectionString = UserSettings.DataBaseConnection
            Trace.WriteLine(cMyClass & "Initialize")

            ' define col for check editor
            FilesToLoadTable.Columns.Add("Import?", Type.GetType("System.Boolean"))
            FilesToLoadTable.Columns.Add("Records", Type.GetType("System.String"))
            FilesToLoadTable.Columns.Add("Imported", Type.GetType("System.String"))
            FilesToLoadTable.Columns.Add("In Error", Type.GetType("System.String"))
            FilesToLoadTable.Columns.Add("File Name", Type.GetType("System.String"))
            FilesToLoadTable.Columns.Add("File Path", Type.GetType("System.String"))
            m_dsFilesToLoad.Tables.Add(FilesToLoadTable)
            ' The DataSet is bound rather than the table; its single table becomes band 0.
            UltraGrid1.DataSource = m_dsFilesToLoad

            ' select between Main and Alt background on the UltraGrid1 (but not highlight)
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor


            UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle

            ' Column 0 is drawn as a checkbox. BeforeCellActivate toggles it in code instead of
            ' letting the grid edit it.
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox

            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False

            UltraGrid1.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide

            ' Registers a named appearance "Format1" and gives it to the checkbox column's cells,
            ' so that column can be styled on its own.
            UltraGrid1.DisplayLayout.Appearances.Add("Format1")
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Layout.Override.CellAppearance = UltraGrid1.DisplayLayout.Appearances("Format1")

            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Width = 50
            UltraGrid1.DisplayLayout.Bands(0).Columns(1).Width = 60
            UltraGrid1.DisplayLayout.Bands(0).Columns(2).Width = 60
            UltraGrid1.DisplayLayout.Bands(0).Columns(3).Width = 60
            UltraGrid1.DisplayLayout.Bands(0).Columns(4).Width = 150
            UltraGrid1.DisplayLayout.Bands(0).Columns(5).Width = 300

            UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            UltraGrid1.DisplayLayout.Bands(0).Columns(1).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            UltraGrid1.DisplayLayout.Bands(0).Columns(2).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            UltraGrid1.DisplayLayout.Bands(0).Columns(3).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            UltraGrid1.DisplayLayout.Bands(0).Columns(4).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            UltraGrid1.DisplayLayout.Bands(0).Columns(5).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left

            UltraGrid1.DisplayLayout.Appearance.BackColor = SystemColors.Window

            ' load config values for auto check
            m_Days = UserSettings.AutoLoad_Days
            ' Each saved value goes to two places: the field the loader thread uses for the
            ' interval, and the editor the user changes and CloseMe saves.
            txtDays.Value = m_Days
            m_Hours = UserSettings.AutoLoad_Hours
            txtHours.Value = m_Hours
            m_Minutes = UserSettings.Autoload_Minutes
            txtMinutes.Value = m_Minutes
            chkDeleteFilesAfterImport.Checked = UserSettings.AutoLoad_DeleteFileAfterImport
            chkOverrideManualFields.Checked = UserSettings.AutoLoad_OverwriteManual
            ' Runs before the thread starts, so it can refuse auto mode (and show its warning) and
            ' set which controls are enabled from the saved run state.
            AutoLoaderStateChanged()

            ' start thread to check inv files
            m_LoaderThread = New Thread(AddressOf LoaderThread)
            m_LoaderThread.Name = "Loader Thread"
            m_LoaderThread.Priority = ThreadPriority.Normal

            ' create as STA thread because the Message Box delegate is initialised on this thread
            ' and is automatically marked as STA
            m_LoaderThread.SetApartmentState(ApartmentState.STA)

            ' start thread to allow start time of auto to lapse
            m_LoaderThread.Start()

        Catch ex As Exception
            Utils.LogError(cMyClass & "Initialize", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' A click on any cell toggles that row's Import? checkbox instead of entering edit mode,
    ''' because activation is always cancelled. Turning a box on also queues the file for a record
    ''' count and wakes the loader thread; turning it off queues nothing. Clicks are ignored while
    ''' the thread is in a pass.
    ''' </summary>
    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) _
    Handles UltraGrid1.BeforeCellActivate
        Dim row As Integer = e.Cell.Row.Index

        Trace.WriteLine(cMyClass & "UltraGrid1_BeforeCellActivate Row " & row)
        Try
            If m_ThreadRunning Then
                ' ignore user selection until the thread direct action is completed
                Trace.WriteLine(cMyClass & "UltraGrid1_BeforeCellActivate Busy => ignore")
                e.Cancel = True
                Return
            End If

            'http://dev.infragistics.com/kb/KB2577.htm
            'how to clear the selected cells and rows collection
            UltraGrid1.Selected.Rows.Clear()
            ' Clears the selection and then sets it, so exactly one row is highlighted.
            UltraGrid1.Rows.Item(row).Selected = True

            ' toggle "check" in first column
            Dim value As Boolean
            value = UltraGrid1.Rows(row).Cells(0).Value
            If value Then
                value = False
            Else
                value = True
            End If
            ' Writing the cell raises AfterCellUpdate, which calls EnableStart to update the Start
            ' button.
            UltraGrid1.Rows(row).Cells(0).Value = value

            e.Cancel = True

            ' if checking then do actual check
            If value Then
                ' changing from off to on
                Dim rnew As New QueueInfo
                rnew.Index = row
                ' Full path is File Path (column 5) + "\" + File Name (column 4). For example,
                ' "D:\Audits" and "pc01.inv" give "D:\Audits\pc01.inv".
                rnew.Path = UltraGrid1.Rows(row).Cells(5).Text & "\" & UltraGrid1.Rows(row).Cells(4).Text
                m_CheckInvQueue.Enqueue(rnew)
                ' Locks the buttons until the loader thread finishes the check and calls
                ' EnableSelection.
                DisableSelection()
                m_CheckInvFiles = True
                m_LoaderEvent.Set()
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraGrid1_BeforeCellActivate", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the folder settings dialogue. Only an OK result asks the loader thread to rescan, so a
    ''' cancelled dialogue leaves the list as it is.
    ''' </summary>
    Private Sub btnUpdateLocations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateLocations.Click

        Try
            Dim frmLoc As New frmAuditFileLocation
            Dim dr As DialogResult
            dr = frmLoc.ShowDialog()
            If dr = DialogResult.OK Then
                Trace.WriteLine(cMyClass & "btnUpdateLocations_Click '" & UserSettings.InvLocations & "'")
                ' start thread to check inv files
                m_RefreshInvFiles = True
                m_LoaderEvent.Set()
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnUpdateLocations_Click", ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' Starts a manual import of the checked rows. It resets the TOTAL boxes, locks the grid and
    ''' options so the selection cannot change mid-run, flags m_LoadInvFiles and wakes the thread.
    ''' The loader thread later re-enables everything through EnableSelection and EnableStart.
    ''' </summary>
    Private Sub btnStartUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStartUpdate.Click
        Try
            Dim i As Integer
            Dim n As Integer = 0

            For i = 0 To UltraGrid1.Rows.Count - 1
                If UltraGrid1.Rows(i).Cells(0).Value Then
                    n += 1
                End If
            Next

            Trace.WriteLine(cMyClass & "btnStartUpdate_Click")
            ' Totals start again for each run; m_LoadAsset_CountChanged adds increments to these
            ' boxes.
            txtTotalImported.Text = "0"
            txtTotalInError.Text = "0"

            ' stop user from playing while asset is being loaded
            UltraGrid1.Enabled = False
            DisableSelection()
            ' Auto mode cannot be toggled during a manual run. The loader thread enables this
            ' button again after the loop.
            btnAutoOnOff.Enabled = False


            m_LoadInvFiles = True
            btnStartUpdate.Enabled = False
            btnStopUpdate.Enabled = True

            ' start thread to check inv files
            m_LoaderEvent.Set()

        Catch ex As Exception
            Utils.LogError(cMyClass & "btnStartUpdate_Click", ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' Runs only on the UI thread (it has no Invoke path) and locks every selection and option
    ''' control. The auto button stays enabled when auto mode is on, so the user can still turn it
    ''' off.
    ''' </summary>
    Private Sub DisableSelection()
        Try
            Trace.WriteLine(cMyClass & "DisableSelection")

            btnAll.Enabled = False
            btnRefreshScreen.Enabled = False
            btnShow.Enabled = False
            chkDeleteFilesAfterImport.Enabled = False
            chkOverrideManualFields.Enabled = False
            grpOptions.Enabled = False

            If Not m_AutoLoadRequired Then
                btnAutoOnOff.Enabled = False
            End If

            txtDays.Enabled = False
            txtHours.Enabled = False
            txtMinutes.Enabled = False

        Catch ex As Exception
            Utils.LogError(cMyClass & "DisableSelection", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Calls itself again through Invoke when entered from the loader thread, so either thread may
    ''' call it. Unlike DisableSelection, it also re-enables the grid, and it always enables the
    ''' auto button.
    ''' </summary>
    Private Sub EnableSelection()
        Try
            Trace.WriteLine(cMyClass & "EnableSelection")
            If Me.InvokeRequired Then
                Dim invokeDelegate As New EnableSelectionInvoke(AddressOf EnableSelection)
                Me.Invoke(invokeDelegate)
            Else
                UltraGrid1.Enabled = True
                btnAll.Enabled = True
                btnRefreshScreen.Enabled = True
                btnShow.Enabled = True
                chkDeleteFilesAfterImport.Enabled = True
                chkOverrideManualFields.Enabled = True
                grpOptions.Enabled = True
                btnAutoOnOff.Enabled = True
                txtDays.Enabled = True
                txtHours.Enabled = True
                txtMinutes.Enabled = True
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "EnableSelection", ex, False)
        End Try

    End Sub


    ''' <summary>
    ''' Completion callback given to the import LoadAsset. It clears the row's checkbox and marks
    ''' the row "Bad file" when the loader reports Result text. If the import log is on, it writes
    ''' an ImportHistory row. Finally it resets the status bar and progress bar for the next file.
    ''' </summary>
    Private Sub LoadInvComplete()
        Trace.WriteLine(cMyClass & "LoadInvComplete")

        Try
            If m_GridAttachedToDataTable Then
                UltraGrid1.Rows(m_Index).Cells(0).Value = False
            End If

            Dim MsgErr As String = ""

            If m_LoadAsset Is Nothing Then
                Trace.WriteLine(cMyClass & "LoadInvComplete LoadAsset not set !!")
                Return
            End If

            ' A non-empty Result means the file failed; an empty one means it succeeded.
            If m_LoadAsset.Result.Length > 0 Then
                Trace.WriteLine(cMyClass & "LoadInvComplete Err " & m_LoadAsset.Result)
                MsgErr = m_LoadAsset.Result
                ' When the licence limit stopped the load, the row is not labelled as a bad file.
                If Not Utils.LicenceLimitReached Then
                    If m_GridAttachedToDataTable Then
                        UltraGrid1.Rows(m_Index).Cells(1).Value = "Bad file"
                    End If
                End If
            End If

            ' add record to import history
            If UserSettings.AutoLoad_KeepImportLog Then
                ' Example with no error, file "C:\A\o'k.inv", 12 added and 1 in error: VALUES
                ' ('C:\A\o''k.inv', 12, 1, '', '', 1, AID). Quotes in the path and the message are
                ' doubled for the SQL literal. On error, ErrorString gets a fixed message,
                ' ErrorXMLReference gets the Result text, and Successful is 0.
                Dim SQL As String = "INSERT INTO ImportHistory (ImportFile, NumberAdded, NumberInError, ErrorString, ErrorXMLReference, Successful,AID) "
                SQL &= "VALUES ('" & Replace(m_InvFileLoading, "'", "''") & "', " & m_LoadAsset.AssetCount & ", " & m_LoadAsset.InErrorCount & ", "
                If MsgErr.Length > 0 Then
                    SQL &= "'Not a valid galnoFen file', '"
                Else
                    SQL &= "'', '"
                End If
                SQL &= Replace(MsgErr, "'", "''") & "', "
                If MsgErr.Length > 0 Then
                    SQL &= "0,"
                Else
                    SQL &= "1,"
                End If
                SQL &= m_LoadAsset.AID.ToString & ")"
                m_db.ExecuteNonQuery(SQL)
            End If

            UpdatePanelText(UltraStatusBar1, "Status", "Complete")
            UpdatePanelText(UltraStatusBar1, "ProgressText", "Import progress")

            ' start progress bar from 0 (ready for next run)
            UpdateProgress(UltraProgressBar1, False, 100)
            UpdateProgress(UltraProgressBar1, True, 0)


        Catch ex As Exception
            Utils.LogError(cMyClass & "LoadInvComplete", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the bar's Maximum when SetValue is False and its Value when SetValue is True. When
    ''' called from the loader thread, it calls itself again on the UI thread with Invoke, which
    ''' blocks the loader thread until the UI thread has run it.
    ''' </summary>
    Private Sub UpdateProgress(ByRef ProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar, _
                                      ByVal SetValue As Boolean, _
                                      ByVal Value As Integer)

        Try
            If Me.InvokeRequired Then
                Dim invokeDelegate As New UpdateProgressInvoke(AddressOf UpdateProgress)
                Me.Invoke(invokeDelegate, New Object() {ProgressBar, SetValue, Value})
            Else
                If SetValue Then
                    ProgressBar.Value = Value
                Else
                    ProgressBar.Maximum = Value
                End If
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "UpdateProgress", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Sets a status bar panel by its key ("Status" or "ProgressText", as given in the designer),
    ''' marshalling to the UI thread like UpdateProgress. Failures are only traced, so a wrong key
    ''' never reaches the error log.
    ''' </summary>
    Private Sub UpdatePanelText(ByRef StatusBar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar, _
                                ByVal Panel As String, _
                                ByVal Text As String)

        Try
            If Me.InvokeRequired Then
                Dim invokeDelegate As New UpdatePanelTextInvoke(AddressOf UpdatePanelText)
                Me.Invoke(invokeDelegate, New Object() {StatusBar, Panel, Text})
            Else
                StatusBar.Panels(Panel).Text = Text
            End If
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "UpdatePanelText Err " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Completion callback for a count check. A non-empty Result unchecks the row and marks it "Bad
    ''' file"; otherwise the Records cell gets the loader's AssetCount for the row in m_Index.
    ''' </summary>
    Private Sub CheckInvComplete()
        Trace.WriteLine(cMyClass & "CheckInvComplete")

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New DelegateSubNoArgs(AddressOf CheckInvComplete))
                Return
            End If
            If m_LoadAsset.Result.Length > 0 Then
                Trace.WriteLine(cMyClass & "CheckInvComplete Err " & m_LoadAsset.Result)
                UltraGrid1.Rows(m_Index).Cells(0).Value = False
                UltraGrid1.Rows(m_Index).Cells(1).Value = "Bad file"
            Else
                UltraGrid1.Rows(m_Index).Cells(1).Value = m_LoadAsset.AssetCount
            End If

        Catch ex As Exception
            Utils.LogError(cMyClass & "CheckInvComplete", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles StatChanged during a load and shows the asset id, the current section and the
    ''' progress in the status bar. Maximum is set before Value so that a larger new value fits. On
    ''' failure, the event data is traced field by field before the error is logged.
    ''' </summary>
    Private Sub LoadAssetProgress(ByVal sender As Object, ByVal e As LoadAssetEventArgs) Handles m_LoadAsset.StatChanged
        Try
            UpdatePanelText(UltraStatusBar1, "Status", "Asset " & e.AssetID)
            UpdatePanelText(UltraStatusBar1, "ProgressText", e.Section)
            UpdateProgress(UltraProgressBar1, False, e.MaxProgress)
            UpdateProgress(UltraProgressBar1, True, e.Progress)
        Catch ex As Exception
            If e IsNot Nothing Then
                Trace.WriteLine(cMyClass & "LoadAssetProgress MaxProgress " & e.MaxProgress & " Progress " & e.Progress)
                If e.AssetID IsNot Nothing Then
                    Trace.WriteLine(cMyClass & "LoadAssetProgress AssetID '" & e.AssetID & "'")
                End If
                If e.Section IsNot Nothing Then
                    Trace.WriteLine(cMyClass & "LoadAssetProgress Section '" & e.Section & "'")
                End If
            End If

            Utils.LogError(cMyClass & "LoadAssetProgress", ex, False)
        End Try

    End Sub
    ''' <summary>
    ''' Works out Start and Stop from scratch. Both start disabled and stay so while a stop is
    ''' pending; Stop is enabled while an import is flagged; otherwise Start is enabled if at least
    ''' one row is checked. Example: no import running and rows 2 and 5 checked gives Start enabled
    ''' and Stop disabled.
    ''' </summary>
    Private Sub EnableStart()
        Trace.WriteLine(cMyClass & "EnableStart")
        Try
            If Me.InvokeRequired Then
                Dim invokeDelegate As New EnableStartInvoke(AddressOf EnableStart)
                Me.Invoke(invokeDelegate)
            Else
                Dim n As Integer
                btnStartUpdate.Enabled = False
                btnStopUpdate.Enabled = False
                If Not m_StopRequested Then
                    If m_LoadInvFiles Then
                        btnStopUpdate.Enabled = True
                    Else
                        For n = 0 To UltraGrid1.Rows.Count - 1
                            If UltraGrid1.Rows(n).Cells(0).Value Then
                                btnStartUpdate.Enabled = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "EnableStart", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the whole selection. If any row is unchecked, m_AllLast is reset to False so every
    ''' row gets checked; if all rows are already checked, the previous m_AllLast decides. Example:
    ''' a first click on a mixed list checks all and leaves m_AllLast True; a second click finds
    ''' none unchecked, clears all and leaves it False.
    ''' </summary>
    Private Sub btnAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAll.Click
        Try
            Dim Selected As Boolean
            Dim n As Integer

            ' Keeps AfterCellUpdate from calling EnableStart once per row; it is called once after
            ' the loop instead.
            m_SelectAllRunning = True
            Selected = False
            For n = 0 To UltraGrid1.Rows.Count - 1
                If Not UltraGrid1.Rows(n).Cells(0).Value Then
                    Selected = True
                    m_AllLast = False
                    Exit For
                End If
            Next

            ' Values set in code raise no cell activation, so no count checks are queued for these
            ' rows.
            For n = 0 To UltraGrid1.Rows.Count - 1
                UltraGrid1.Rows(n).Cells(0).Value = Not m_AllLast
            Next

            m_SelectAllRunning = False
            EnableStart()

            m_AllLast = Not m_AllLast
        Catch ex As Exception
            Utils.LogError("frmInventoryUpdate.btnAll_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on in the designer, so these keys work whichever control has focus. F5 asks
    ''' the loader thread to rescan the folders, and F1 opens the help file.
    ''' </summary>
    Private Sub frmInventoryUpdate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles MyBase.KeyDown
        Try

            Trace.WriteLine(cMyClass & "frmInventoryUpdate_KeyDown " & e.KeyData)

            If e.KeyData = Windows.Forms.Keys.F5 Then
                m_RefreshInvFiles = True
                m_LoaderEvent.Set()
            End If

            ' help key ?
            If (e.KeyCode = Keys.F1) Then
                Try
                    Help.ShowHelp(Me, UserSettings.HelpFileName)
                Catch ex As Exception
                    Utils.LogError("frmInventoryUpdate." & "frmInventoryUpdate_KeyDown", ex, False)
                End Try
            End If

        Catch ex As Exception
            Utils.LogError("frmInventoryUpdate." & "frmInventoryUpdate_KeyDown", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Queues every row whose Records cell is still DBNull (never counted), locks the selection and
    ''' wakes the loader thread. Rows already counted or marked "Bad file" are skipped. If nothing
    ''' was queued, the thread still runs its check step and re-enables the selection at once.
    ''' </summary>
    Private Sub btnShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShow.Click
        Try
            ' queue every file whose record count is not yet known
            Dim i As Integer
            DisableSelection()
            For i = 0 To UltraGrid1.Rows.Count - 1
                If UltraGrid1.Rows(i).Cells(1).Value Is DBNull.Value Then
                    ' don't do reload => it hits the count if you try to load the same file several times
                    Dim rnew As New QueueInfo
                    rnew.Index = i
                    rnew.Path = UltraGrid1.Rows(i).Cells(5).Text & "\" & UltraGrid1.Rows(i).Cells(4).Text
                    m_CheckInvQueue.Enqueue(rnew)
                End If
            Next
            m_CheckInvFiles = True
            m_LoaderEvent.Set()

        Catch ex As Exception
            Utils.LogError(cMyClass & "btnShow_Click", ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' Only asks for a stop: the loader object is told to abort, and the loader thread ends the run
    ''' at its next check after the current file. The button stays disabled until EnableStart runs
    ''' after m_StopRequested is cleared.
    ''' </summary>
    Private Sub btnStopUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStopUpdate.Click
        Try

            Trace.WriteLine(cMyClass & "btnStopUpdate_Click")

            ' stop button clicked
            m_StopRequested = True
            btnStopUpdate.Enabled = False
            If m_LoadAsset IsNot Nothing Then
                m_LoadAsset.Abort = True
            End If

        Catch ex As Exception
            Utils.LogError(cMyClass & "btnStopUpdate_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Applies UserSettings.AutoLoad_RunState. Turning auto on resets the totals and schedules the
    ''' first run one interval from now. It is refused when 'Delete files after import' is
    ''' unchecked: the run state is forced off, a warning is shown, and Exit Try skips the wake-up.
    ''' The second block always runs and sets the caption and locks or unlocks the screen from the
    ''' final run state.
    ''' </summary>
    Private Sub AutoLoaderStateChanged()
        Trace.WriteLine(cMyClass & "AutoLoaderStateChanged")
        Try
            If UserSettings.AutoLoad_RunState Then

                txtTotalImported.Text = "0"
                txtTotalInError.Text = "0"

                If chkDeleteFilesAfterImport.Checked = False Then
                    UserSettings.AutoLoad_RunState = False
                    Dim fmsg As New frmShowMessage
                    fmsg.Text = "Warning"
                    fmsg.Message = "You must have 'Delete files after import' checked to use auto import otherwise the same files will be repeatedly imported."
                    fmsg.ShowDialog(Me)
                    Exit Try
                End If
                ' Example: with 0 days, 2 hours and 15 minutes set at 10:00, the first import is
                ' due at 12:15. The loader thread compares this on each pass, and an idle thread
                ' wakes every 15 seconds.
                m_Days = txtDays.Value
                m_Hours = txtHours.Value
                m_Minutes = txtMinutes.Value
                m_NextLoadTime = Now.Add(New TimeSpan(m_Days, m_Hours, m_Minutes, 0))
                Trace.WriteLine(cMyClass & "AutoLoaderStateChanged Time to start set to '" & m_NextLoadTime.ToLongTimeString & "'")
                m_AutoLoadRequired = True

            Else
                m_AutoLoadRequired = False
            End If
            EnableStart()

            ' wake the thread so that it checks whether to auto import
            m_LoaderEvent.Set()
        Catch ex As Exception
            Utils.LogError(cMyClass & "AutoLoaderStateChanged", ex, False)
        End Try
        Try
            If UserSettings.AutoLoad_RunState Then
                btnAutoOnOff.Text = cAutoOn
                DisableSelection()
                UltraGrid1.Enabled = False
                lblTop.Enabled = False
                btnUpdateLocations.Enabled = False
            Else
                btnAutoOnOff.Text = cAutoOff
                EnableSelection()
                UltraGrid1.Enabled = True
                lblTop.Enabled = True
                btnUpdateLocations.Enabled = True
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "AutoLoaderStateChanged", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Body of the loader thread, one pass per wake-up. Each pass runs in order: stop if shutting
    ''' down, apply a pending connection string, rescan the folders, run queued count checks, start
    ''' a scheduled import if due, run the import, close the database, then wait up to 15 seconds
    ''' for m_LoaderEvent. A timeout still checks the schedule, which is how auto import fires with
    ''' no UI action. An exception that escapes a pass ends the thread.
    ''' </summary>
    Private Sub LoaderThread()
        Trace.WriteLine(cMyClass & "LoaderThread")

        Dim Info As QueueInfo
        Try
            ' Overwrites the due time that AutoLoaderStateChanged set in Initialize. If auto mode
            ' was saved as on, the first scheduled import therefore runs on the thread's first
            ' pass.
            m_NextLoadTime = Now

            While True
                Trace.WriteLine(cMyClass & "LoaderThread Running Check " & m_CheckInvFiles & " Load " & m_LoadInvFiles & " Refresh " & m_RefreshInvFiles)
                ' Marks the pass as busy, so grid clicks are refused until the wait below.
                m_ThreadRunning = True
                If m_threadShutdown Then
                    Trace.WriteLine(cMyClass & "LoaderThread Shutting down !")
                    Exit While
                End If

                ' check if db connection is to be changed
                If m_NewDBConnection IsNot Nothing Then
                    Trace.WriteLine(cMyClass & "LoaderThread Changing DB connection")
                    m_db.ConnectionString = m_NewDBConnection
                    m_NewDBConnection = Nothing
                End If

                ' refresh inventory file list ?
                If m_RefreshInvFiles Then
                    m_RefreshInvFiles = False
                    RefreshInvFiles()
                End If

                ' checking an inventory file to get the number of records in the file
                If m_CheckInvFiles Then
                    m_CheckInvFiles = False
                    Try
                        Trace.WriteLine(cMyClass & "LoaderThread Check Inv Files")

                        ' any files to check ?
                        While m_CheckInvQueue.Count > 0
                            m_AssetLoadInProgress = True
                            Info = m_CheckInvQueue.Dequeue

                            m_InvFileLoading = Info.Path
                            m_LoadAsset = New LoadAsset(AddressOf CheckInvComplete, m_InvFileLoading, Nothing, m_hWnd)

                            ' Set before the check runs, because the count events and the
                            ' completion callback write to this row.
                            m_Index = Info.Index
                            UpdatePanelText(UltraStatusBar1, "Status", "Checking")
                            m_LoadAsset.CheckINVFile()
                            m_InvFileLoading = Nothing
                            m_AssetLoadInProgress = False

                            If m_threadShutdown Then
                                Trace.WriteLine(cMyClass & "LoaderThread Shutting down !")
                                Return
                            End If

                            ' A stop ends the checks with the remaining entries still queued; they
                            ' run with the next check request. GoTo skip bypasses the status text
                            ' but still lets the schedule and import steps run in this pass.
                            If m_StopRequested Then
                                Trace.WriteLine(cMyClass & "LoaderThread Stop requested")
                                m_StopRequested = False
                                EnableSelection()
                                GoTo skip
                            End If
                        End While
                        EnableSelection()

                        If Utils.LicenceLimitReached Then
                            UpdatePanelText(UltraStatusBar1, "Status", "License limit reached")
                        Else
                            UpdatePanelText(UltraStatusBar1, "Status", "Complete")
                        End If

                    Catch ex As Exception
                        Utils.LogError(cMyClass & "LoaderThread", ex, False)
                    End Try
                End If

skip:
                ' check if time to check the inventory dir for new inv files
                If m_AutoLoadRequired AndAlso m_NextLoadTime <= Now Then
                    m_NextLoadTime += New TimeSpan(m_Days, m_Hours, m_Minutes, 0)
                    Trace.WriteLine(cMyClass & "LoaderThread Time to load inv files. Next '" & m_NextLoadTime.ToLongTimeString & "'")
                    m_LoadInvFiles = True
                    ' Rescans the folders so newly arrived files are listed; the import block
                    ' below then runs in this same pass.
                    RefreshInvFiles()
                    EnableStart()
                End If

                ' Import runs only with a database object that has a connection string. Without
                ' one, the request flag stays set and later passes try again.
                If m_db IsNot Nothing AndAlso m_db.ConnectionString.Length > 0 AndAlso m_LoadInvFiles Then
                    ' start importing 
                    Try
                        ' get number of invs to convert
                        Dim l As Integer
                        Dim n As Integer
                        Dim Path As String
                        Dim File As String

                        ' Last index to visit, taken from the grid rows or from the bound table
                        ' depending on which holds the list. An empty list gives -1, so the loop
                        ' body never runs.
                        If m_GridAttachedToDataTable Then
                            l = UltraGrid1.Rows.Count - 1
                        Else
                            l = m_dsFilesToLoad.Tables(0).Rows.Count - 1
                        End If

                        Trace.WriteLine(cMyClass & "LoaderThread To load " & l + 1)

                        Utils.UpdateAssetTotal(m_db)

                        ' One LoadAsset serves the whole run, and only InvToLoad changes per file.
                        ' The override option is read once here for the run.
                        m_LoadAsset = New LoadAsset(AddressOf LoadInvComplete, "", m_db, m_hWnd)
                        m_LoadAsset.ClearAssetAfterLoad = False
                        m_LoadAsset.OverRideManual = chkOverrideManualFields.Checked
                        For n = 0 To l
                            m_Index = n
                            m_AssetLoadInProgress = True
                            ' A connection change requested mid-run ends the run. m_LoadInvFiles
                            ' is then cleared below, so the remaining files are not resumed.
                            If m_NewDBConnection IsNot Nothing Then
                                ' pending db connection => shutdown loader (on user's instructions) and open new connection instead of loader
                                Exit For
                            End If
                            ' Auto mode imports every listed file whatever its checkbox; a manual
                            ' run imports only checked rows, and only when the grid holds the
                            ' list.
                            If m_AutoLoadRequired OrElse (m_GridAttachedToDataTable AndAlso UltraGrid1.Rows(n).Cells(0).Value) Then
                                If m_GridAttachedToDataTable Then
                                    m_InvFileLoading = UltraGrid1.Rows(n).Cells(5).Text & "\" & UltraGrid1.Rows(n).Cells(4).Text
                                Else
                                    File = m_dsFilesToLoad.Tables(0).Rows(n)(4)
                                    Path = m_dsFilesToLoad.Tables(0).Rows(n)(5)
                                    m_InvFileLoading = Path & "\" & File
                                End If

                                Trace.WriteLine(cMyClass & "LoaderThread Loading '" & m_InvFileLoading & "'")
                                ' attach name of INV file which contains assets to be loaded
                                m_LoadAsset.InvToLoad = m_InvFileLoading

                                ' start transaction here because to populate AssetToLoad table can take a lot
                                ' (30% elapsed time) on a Express DB engine (no CED in machine)
                                ' alternative is better to up level to end everything in one trans
                                m_db.BeginTransaction()
                                m_LoadAsset.LoadINVFile()
                                m_db.Commit()
                                ' Hitting the licence limit sets the stop flag and turns auto mode
                                ' off; the stop block below handles both.
                                If m_LoadAsset.LicenceLimitReached Then
                                    ' licence limit reached => stop processing
                                    Trace.WriteLine(cMyClass & "LoaderThread Licence limit reached")
                                    m_StopRequested = True
                                    m_AutoLoadRequired = False
                                Else
                                    Trace.WriteLine(cMyClass & "LoaderThread Load Inv File '" & m_InvFileLoading & "' Complete")
                                End If

                            End If
                            m_AssetLoadInProgress = False

                            If m_threadShutdown Then
                                Trace.WriteLine(cMyClass & "LoaderThread Shutting down !")
                                ' return required so that thread finishes !
                                Return
                            End If

                            ' Ends the run after the current file and clears the import flag, so
                            ' the next pass does not resume it. If the licence limit caused the
                            ' stop, the user is told: a dialogue (and an optional web page when
                            ' Utils.InternetOK) if the form is visible, otherwise a message posted
                            ' to m_hWnd. Auto mode is then turned off in UserSettings.
                            If m_StopRequested Then
                                Trace.WriteLine(cMyClass & "LoaderThread Stop requested")
                                m_StopRequested = False
                                m_LoadInvFiles = False
                                m_InvFileLoading = Nothing
                                EnableSelection()
                                If m_LoadAsset.LicenceLimitReached Then
                                    If Me.Visible Then
                                        Dim fmsg As New frmShowMessage
                                        fmsg.Text = "galnoFen"
                                        fmsg.Message = "Licence limit reached"
                                        fmsg.ShowDialog(Me)

                                        If Utils.InternetOK Then
                                            Dim fBrowser As New frmWebBrowser
                                            fBrowser.AxWebBrowser1.Navigate("http://supportcenteronline.com/ics/support/default.asp?deptID=1808&task=knowledge&questionID=155")
                                            fBrowser.WinSize = New System.Drawing.Size(800, 700)
                                            fBrowser.ShowDialog(Me)
                                            fBrowser.Dispose()
                                        End If
                                        Application.DoEvents()

                                    Else
                                        Trace.WriteLine(cMyClass & "LoaderThreadLicence limit, not Visible")
                                        ' With the form hidden, the notice goes to the main window
                                        ' as a posted message instead of a dialogue.
                                        API.PostMessage(m_hWnd, 1029, 0, 0)
                                    End If

                                    UserSettings.AutoLoad_RunState = False
                                    ' Applies the now-off run state, which unlocks the screen and
                                    ' sets the caption to AUTO-OFF.
                                    AutoLoaderStateChanged()
                                End If
                                GoTo skip1
                            End If


                            ' m_InvFileLoading is Nothing for skipped rows, so only files that
                            ' went through LoadINVFile are deleted. A failed delete (for example,
                            ' a locked file) is ignored and the file stays where it is.
                            If chkDeleteFilesAfterImport.Checked AndAlso m_InvFileLoading IsNot Nothing Then
                                Try
                                    System.IO.File.Delete(m_InvFileLoading)
                                Catch ex As Exception
                                End Try
                            End If
                            m_InvFileLoading = Nothing
                        Next

                        ' In auto mode the screen stays locked after the run, because
                        ' AutoLoaderStateChanged keeps it disabled while auto is on.
                        m_LoadInvFiles = False
                        If Not m_AutoLoadRequired Then
                            ' EnableSelection also enables the auto button, on the UI thread.
                            EnableSelection()
                            UpdatePanelText(UltraStatusBar1, "Status", "Complete")
                        End If

                    Catch ex As Exception
                        ' drop the partly imported file; Close at the end of the pass would commit it
                        m_db.RollBack()
                        Utils.LogError(cMyClass & "LoaderThread", ex, False)
                        m_LoadInvFiles = False
                        m_InvFileLoading = Nothing
                        m_AssetLoadInProgress = False
                        If Not m_AutoLoadRequired Then
                            EnableSelection()
                        End If
                    End Try
skip1:
                    ' Reached after a normal run, a stop or an exception, so the Start and Stop
                    ' buttons always reflect the new state.
                    EnableStart()
                End If 'If m_db IsNot Nothing AndAlso 

                ' Only traced; the pass still goes on to the wait.
                If m_db Is Nothing OrElse m_db.ConnectionString.Length = 0 Then
                    Trace.WriteLine(cMyClass & "LoaderThread No database open!")
                End If

                If m_db IsNot Nothing Then
                    ' release memory for DB
                    m_db.Close()
                End If

                ' The timeout makes the loop run at least every 15 seconds without a signal, which
                ' is what lets the schedule fire.
                m_ThreadRunning = False
                m_LoaderEvent.WaitOne(15000, False)
            End While
        Catch ex As Exception
            Utils.LogError(cMyClass & "LoaderThread", ex, False)
        End Try

        Trace.WriteLine(cMyClass & "LoaderThread Shutdown !!")
    End Sub

    ''' <summary>
    ''' Runs on the loader thread: lists every *.inv file in the semicolon-separated
    ''' UserSettings.InvLocations (a missing folder is traced and skipped) and hands the list to
    ''' FillFilesToLoad. Example: "D:\Audits" holding pc01.inv gives the row Import? False,
    ''' File Name "pc01.inv", File Path "D:\Audits"; Records stays DBNull until counted.
    ''' </summary>
    Private Sub RefreshInvFiles()
        Trace.WriteLine(cMyClass & "RefreshInvFiles '" & UserSettings.InvLocations & "'")
        Try
            Dim dt As DataTable = m_dsFilesToLoad.Tables("Files To Load").Clone
            For Each InvDir As String In UserSettings.InvLocations.Split(";"c)
                If InvDir.Length > 0 Then
                    Try
                        For Each InvFile As FileInfo In New DirectoryInfo(InvDir).GetFiles("*.inv")
                            dt.Rows.Add(New Object() {False, DBNull.Value, DBNull.Value, DBNull.Value, InvFile.Name, InvDir})
                        Next
                    Catch ex As Exception
                        Trace.WriteLine(cMyClass & "RefreshInvFiles Err " & ex.Message)
                    End Try
                End If
            Next
            FillFilesToLoad(dt)
        Catch ex As Exception
            Utils.LogError(cMyClass & "RefreshInvFiles", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the rows of the "Files To Load" table with dt, on the UI thread once the form has a
    ''' window. Only then does the grid hold the list, so m_GridAttachedToDataTable follows it;
    ''' before the form is first shown the loader thread reads the table itself.
    ''' </summary>
    Private Sub FillFilesToLoad(ByVal dt As DataTable)
        If Me.InvokeRequired Then
            Me.Invoke(New DelegateSubDataTable(AddressOf FillFilesToLoad), New Object() {dt})
        Else
            m_dsFilesToLoad.Tables("Files To Load").Clear()
            m_dsFilesToLoad.Tables("Files To Load").Merge(dt)
            m_GridAttachedToDataTable = Me.IsHandleCreated
            EnableStart()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the default spin behaviour: NextItem counts down and PreviousItem counts up, each
    ''' kept inside MinValue..MaxValue (0 to 99 for days). Example: at 0 a down click leaves 0, and
    ''' at 98 an up click gives 99.
    ''' </summary>
    Private Sub txtDays_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtDays.EditorSpinButtonClick
        Try
            Trace.WriteLine(cMyClass & "txtDays_EditorSpinButtonClick")
            Dim N As Integer
            Dim max As Integer
            Dim min As Integer
            N = txtDays.Value
            max = txtDays.MaxValue
            min = txtDays.MinValue
            ' down button subtracts one, up button adds one
            Select Case e.ButtonType
                Case Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem
                    If N > min Then
                        N -= 1
                    End If
                Case Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem
                    If N < max Then
                        N += 1
                    End If
            End Select

            ' Update the value of the control; the change
            ' will be reflected in the methods called later
            ' in the EditorSpinButtonClick event
            txtDays.Value = N
        Catch ex As Exception
            Utils.LogError(cMyClass & "txtDays_EditorSpinButtonClick", ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' Same spin handling for hours, kept within 0..23.
    ''' </summary>
    Private Sub txtHours_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtHours.EditorSpinButtonClick
        Try
            Trace.WriteLine(cMyClass & "txtHours_EditorSpinButtonClick")
            Dim N As Integer
            Dim max As Integer
            Dim min As Integer
            N = txtHours.Value
            max = txtHours.MaxValue
            min = txtHours.MinValue
            ' down button subtracts one, up button adds one
            Select Case e.ButtonType
                Case Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem
                    If N > min Then
                        N -= 1
                    End If
                Case Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem
                    If N < max Then
                        N += 1
                    End If
            End Select

            ' Update the value of the control; the change
            ' will be reflected in the methods called later
            ' in the EditorSpinButtonClick event
            txtHours.Value = N
        Catch ex As Exception
            Utils.LogError(cMyClass & "txtHours_EditorSpinButtonClick", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same spin handling for minutes, kept within 0..59.
    ''' </summary>
    Private Sub txtMinutes_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtMinutes.EditorSpinButtonClick
        Try
            Trace.WriteLine(cMyClass & "txtMinutes_EditorSpinButtonClick")
            Dim N As Integer
            Dim max As Integer
            Dim min As Integer
            N = txtMinutes.Value
            max = txtMinutes.MaxValue
            min = txtMinutes.MinValue
            ' down button subtracts one, up button adds one
            Select Case e.ButtonType
                Case Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem
                    If N > min Then
                        N -= 1
                    End If
                Case Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem
                    If N < max Then
                        N += 1
                    End If
            End Select

            ' Update the value of the control; the change
            ' will be reflected in the methods called later
            ' in the EditorSpinButtonClick event
            txtMinutes.Value = N
        Catch ex As Exception
            Utils.LogError(cMyClass & "txtMinutes_EditorSpinButtonClick", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Requests a rescan; F5, form Load and the locations dialogue set the same flag.
    ''' </summary>
    Private Sub btnRefreshScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefreshScreen.Click
        Try
            Trace.WriteLine(cMyClass & "btnRefreshScreen_Click")
            m_RefreshInvFiles = True
            m_LoaderEvent.Set()
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnRefreshScreen_Click", ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' Any cell change, including the checkbox toggled by BeforeCellActivate and the counts written
    ''' by the loader callbacks, re-evaluates the Start button, except while btnAll is rewriting all
    ''' rows.
    ''' </summary>
    Private Sub UltraGrid1_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles UltraGrid1.AfterCellUpdate
        Try
            Dim index As Integer = e.Cell.Column.Index
            If m_SelectAllRunning Then Return

            ' if "check" checkbox pressed then ensure start button is enabled
            EnableStart()

        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraGrid1_AfterCellUpdate", ex, False)
        End Try
    End Sub

    ' change in the number of records loaded and in error
    Private Sub m_LoadAsset_CountChanged(ByVal sender As Object, ByVal e As LoadAssetCountEventArgs) Handles m_LoadAsset.CountChanged
        Trace.WriteLine(cMyClass & "m_LoadAsset_CountChanged Loaded " & e.NumLoaded & " InError " & e.NumInError)

        Try
            ' Marshals to the UI thread, then turns the loader's running per-file totals into
            ' increments. A 0/0 event resets the baselines and marks the start of a new file. For
            ' imports, the row shows the file's own totals and the TOTAL boxes grow by the
            ' difference from the last event; for checks, the Records cell shows the count.
            If Me.InvokeRequired Then
                Dim invokeDelegate As New m_LoadAsset_CountChangedInvoke(AddressOf m_LoadAsset_CountChanged)
                Me.Invoke(invokeDelegate, New Object() {sender, e})
            Else
                Dim numAdded As Integer
                Dim numInError As Integer
                If e.NumLoaded = 0 And e.NumInError = 0 Then
                    m_LastAssetCount = 0
                    m_LastInErrorCount = 0
                    Return
                End If
                If e.Type = LoadAssetType.LoadInvFile Then
                    ' counts to do with inventory files
                    UltraGrid1.Rows(m_Index).Cells(2).Value = e.NumLoaded
                    UltraGrid1.Rows(m_Index).Cells(3).Value = e.NumInError


                    ' Example: events 3/1 and then 5/1 for one file add 3 and 1, then 2 and 0,
                    ' leaving TOTAL at 5 imported and 1 in error. A count that drops gives a
                    ' negative difference, which is not added.
                    numAdded = e.NumLoaded - m_LastAssetCount
                    numInError = e.NumInError - m_LastInErrorCount

                    If numAdded > 0 Then
                        Dim tot As Integer = Integer.Parse(txtTotalImported.Text) + numAdded
                        txtTotalImported.Text = tot
                    End If

                    ' if number in error changes from last time => update total
                    If numInError > 0 Then
                        Dim tot As Integer = Integer.Parse(txtTotalInError.Text) + numInError
                        txtTotalInError.Text = tot
                    End If
                End If

                ' count of some items held within the INV file
                If e.Type = LoadAssetType.CheckINVFile Then
                    UltraGrid1.Rows(m_Index).Cells(1).Value = e.NumLoaded
                End If

                m_LastAssetCount = e.NumLoaded
                m_LastInErrorCount = e.NumInError
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "m_LoadAsset_CountChanged", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Flips the saved run state and lets AutoLoaderStateChanged apply it. That call may switch it
    ''' straight back off when deleting after import is not enabled.
    ''' </summary>
    Private Sub btnAutoOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAutoOnOff.Click

        Try
            UserSettings.AutoLoad_RunState = Not UserSettings.AutoLoad_RunState
            AutoLoaderStateChanged()

        Catch ex As Exception
            Utils.LogError(cMyClass & "btnAutoOnOff_Click", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the help file named in UserSettings, as F1 does.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Grid data errors are only written to the trace, never shown to the user. When the error
    ''' concerns a cell, its row and column indices are traced too.
    ''' </summary>
    Private Sub UltraGrid1_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles UltraGrid1.Error
        Try
            Dim DataErrorInfo As Infragistics.Win.UltraWinGrid.DataErrorInfo
            Trace.WriteLine(cMyClass & "UltraGrid1_Error ErrorType " & e.ErrorType.ToString)
            Trace.WriteLine(cMyClass & "UltraGrid1_Error ErrorText " & e.ErrorText)
            DataErrorInfo = e.DataErrorInfo
            If DataErrorInfo IsNot Nothing Then
                If DataErrorInfo.Cell Is Nothing Then
                    Trace.WriteLine(cMyClass & "UltraGrid1_Error Row " & DataErrorInfo.Row.Index)
                Else
                    Trace.WriteLine(cMyClass & "UltraGrid1_Error Row " & DataErrorInfo.Row.Index & " Cell " & DataErrorInfo.Cell.Column.Index)
                End If
            End If

        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraGrid1_Error", ex, False)
        End Try
    End Sub


End Class
