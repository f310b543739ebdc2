Option Explicit On
Option Strict On

Imports System.IO
Imports System.Net
Imports System.Threading
Imports Microsoft.Win32
Imports System.Management
Imports JRO
Imports System.Web
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Windows.Forms

''' <summary>
''' Shared helpers for the whole console, with start-up logic first. Main checks for another running
''' copy, parses the command line, and then chooses one of three paths: the first-run setup wizard,
''' a headless import of inventory files, or the main form. SetLicenceDetails turns the stored
''' licence and the demo lock file into module-level limits, and UpdateAssetTotal with
''' LicenceLimitReached compares those limits against the asset count. The report path runs from
''' CreateReport through LoadReport, which parses a report script into query and operation tables,
''' to GenerateReport and DoOperations, which run the queries and write paired XML and XSL streams
''' for transformation. The remaining routines delete or add asset and software-dictionary rows,
''' convert dates and WMI values, and read rows defensively.
''' </summary>
Module Utils

#Region "Module Variables"

	' class name for error handling
	Const cMyClass As String = "Utils."

	' Max number of users/assets allowed when on a limited licensed
	' Also the max number of assets for the DEMO software
	Const cMaxLimitedUsers As Integer = 10
	''' <summary>
	''' cMaxDemoUsers caps assets when the licence fails to decode, for DEMO licences still inside
	''' their trial, and for licences rejected by the expiry-date checks; cMaxLimitedUsers replaces
	''' it once a DEMO trial period has run out.
	''' </summary>
	Const cMaxDemoUsers As Integer = 100

	' The maximum number of assets allowed, based on current licence
	Public TotalAssetsAllowed As Integer

	' Current total number of assets
	Public CurrentAssetTotal As Integer

	' Current license details
	Public IsDemo As Boolean = True
	''' <summary>
	''' Set only by SetLicenceDetails, which resets it to False first. It becomes True when the
	''' licence's expiry date has passed, is earlier than the cut-off date, or cannot be parsed.
	''' </summary>
	Public LicenceExpired As Boolean = False
	''' <summary>
	''' Filled by SetLicenceDetails. It stays empty on success paths that throw before the end, and
	''' it holds only "[Invalid License]" when decoding fails.
	''' </summary>
	Public ConsoleTitle As String = ""

	' Default report header, based on current licence
	Public DefaultReportHeader As String

	' File name for license lock file
	Private Const cLicenseLockFile As String = "laUtils32.dat"

	' Console window handle
	Public ConsoleWindow_hWnd As IWin32Window

#End Region

#Region "Module Enums"

	Public Enum DBTypeRequired
		[Jet]
		[MSDE]
		[SQLServer]
	End Enum

	''' <summary>
	''' Layout choice for one report query. LoadReport stores it with CStr, which gives its numeric
	''' value, and GenerateReport casts it back. NotSet lets GenerateReport choose from the row
	''' count.
	''' </summary>
	Public Enum VerticalOperation
		VerticalRequired
		HorizontalRequired
		NotSet
	End Enum

	Public Enum LicenseMapperType
		Unknown
		AssetID
		Operating_system
		Serial_number
		File_match
		Registry_match
	End Enum

#End Region

#Region "ClearAssertSummaryCache"

	' Clear the asset summary cache. This cache contains the previously generated
	' html version of AssetSummary and optional software report.
	Public Function ClearAssertSummaryCache(ByVal CachePath As String) As Boolean
		Trace.WriteLine("Utils.ClearAssertSummaryCache")
		Dim sCacheFile As String
		Try
			' The folder is recreated so that the GetFiles calls below cannot fail because it is
			' missing. Only *.html and *.sql files are removed, and a file that cannot be deleted
			' is traced and skipped.
			If Not (System.IO.Directory.Exists(CachePath)) Then
				' just in case it got deleted
				System.IO.Directory.CreateDirectory(CachePath)
			End If

			' Delete html files
			Dim FileList() As String
			FileList = System.IO.Directory.GetFiles(CachePath, "*.html")
			For Each sCacheFile In FileList
				Try
					System.IO.File.Delete(sCacheFile)
				Catch ex As Exception
					Trace.WriteLine("Utils.ClearAssertSummaryCache Failed to delete '" & sCacheFile & "' " & ex.Message)
				End Try
			Next

			' Delete sql files
			FileList = System.IO.Directory.GetFiles(CachePath, "*.sql")
			For Each sCacheFile In FileList
				Try
					System.IO.File.Delete(sCacheFile)
				Catch ex As Exception
					Trace.WriteLine("Utils.ClearAssertSummaryCache Failed to delete '" & sCacheFile & "' " & ex.Message)
				End Try
			Next

		Catch ex As Exception
			LogError("Utils.ClearAssertSummaryCache", ex)
		End Try
	End Function

#End Region

	' Updates the total number of assets
#Region "UpdateAssetTotal"
	''' <summary>
	''' Counts the assets that count against the licence, stores the count in CurrentAssetTotal for
	''' LicenceLimitReached, and returns it. Any failure, or a database that is not open, gives 0.
	''' </summary>
	Public Function UpdateAssetTotal(ByRef db As DBAccess) As Integer
		Trace.WriteLine("Utils.UpdateAssetTotal")
		Dim TotalInDB As Integer = 0
		Dim SQLRet As String
		Try
			If db.IsDBOpen Then
				db.Close()
				' Generic equipment rows are left out of the count, so assets added by
				' ManualAddAsset with that type never use up licence seats.
				SQLRet = db.ExecuteScalar("SELECT COUNT(AID) FROM Asset WHERE AssetType <> 'GenEqpt'")
				If SQLRet IsNot Nothing Then
					TotalInDB = Integer.Parse(SQLRet)
				End If
			End If
		Catch ex As Exception
			LogError("Utils.UpdateAssetTotal", ex)
		End Try
		' Assigned outside the Try, so CurrentAssetTotal is always overwritten, including with 0
		' after an error.
		CurrentAssetTotal = TotalInDB
		Return TotalInDB
	End Function
#End Region

	' Tests to see if license limit has been reached
#Region "LicenceLimitReached"
	Public Function LicenceLimitReached() As Boolean
		' Strictly greater than: with TotalAssetsAllowed = 100, the limit counts as reached only
		' when the 101st asset exists. An unlimited licence sets the allowance to
		' Integer.MaxValue, so this is never true for it.
		Return CurrentAssetTotal > TotalAssetsAllowed
	End Function
#End Region

#Region "Main Entry Point"

	''' <summary>
	''' Created in Main before any form appears. Main calls ShowSplashScreen on it just before
	''' RunMainForm.
	''' </summary>
	Public SplashScreenBW As SplashScreenBackgroundWorker
	''' <summary>
	''' Created afresh by each SendRegistrationDetails call. The handler below runs on a thread-pool
	''' thread, so the registration upload never blocks the UI.
	''' </summary>
	Private WithEvents m_RegistrationBW As BackgroundWorker
	''' <summary>
	''' Declared WithEvents so that CreateRegistrationRecordCompleted is routed to the completion
	''' handler below.
	''' </summary>
	Private WithEvents m_RegService As RegistrationWS.Registration

	Private Sub m_RegistrationBW_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_RegistrationBW.DoWork
		Trace.WriteLine("Utils.m_RegistrationBW_DoWork")
		Try
			' The registration record arrives as the worker argument given to RunWorkerAsync in
			' SendRegistrationDetails.
			m_RegService = New RegistrationWS.Registration
			m_RegService.RegistrationRecordValue = CType(e.Argument, RegistrationWS.RegistrationRecord)
			' The asynchronous call returns at once. Success or failure is reported only through
			' the Completed handler, which only traces the outcome.
			m_RegService.CreateRegistrationRecordAsync()
			Trace.WriteLine("Utils.m_RegistrationBW_DoWork Registration details sent")
		Catch ex As Exception
			LogError("Utils.m_RegistrationBW_DoWork", ex)
		End Try
	End Sub

	''' <summary>
	''' Runs when the web service call finishes. A failure is only traced and never shown to the
	''' user or retried.
	''' </summary>
	Private Sub m_RegService_CreateRegistrationRecordCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles m_RegService.CreateRegistrationRecordCompleted
		If e.Error IsNot Nothing Then
			Trace.WriteLine("Utils.m_RegService_CreateRegistrationRecordCompleted Registration failed")
			Trace.WriteLine(e.Error.Message.ToString)
		Else
			Trace.WriteLine("Utils.m_RegService_CreateRegistrationRecordCompleted Registration completed ok")
		End If
	End Sub

	''' <summary>
	''' Process entry point. Single-instance check, user folders, switches, then exactly one of:
	''' setup wizard (first run), import-and-exit (/E), or the normal main form. Every failure ends
	''' in LogError and the process returns.
	''' </summary>
	<STAThread()> _
	Public Sub Main()

		' Registered first, so that exceptions thrown on any thread during start-up also reach
		' OnDomainException.
		AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnDomainException

		' GetProcessesByName includes this process, so an upper bound above 0 means at least two
		' processes with this name, and the newer one quits.
		If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 OrElse OtherCopyUnderMono() Then
			' Is already running so bomb out
			MsgBox("Is already running")
			Return
		End If

		' ***************************************************************
		' *  To create a single instanced apps, place any code above    *
		' *  the next line and add in any code that you do want to run  *
		' *  if an additional instance tries to start below this line   *
		' ***************************************************************

		Try

			' Load user settings
			UserSettings.LoadUserSettings()
			Trace.WriteLine("UserBase -> " & UserSettings.UserBase)

			Dim SetupForm As frmSetupWizard

			' Created early so that both main-form paths below can show the splash screen before
			' RunMainForm.
			SplashScreenBW = New SplashScreenBackgroundWorker

			' Make sure Aggent sub directories exist under user base folder
			Try
				' Each folder is created only when missing. A failure here is traced but does not
				' stop start-up.
				If Not Directory.Exists(UserSettings.UserBase & "\" & "AgentProfiles") Then
					Directory.CreateDirectory(UserSettings.UserBase & "\" & "AgentProfiles")
				End If
				If Not Directory.Exists(UserSettings.UserBase & "\" & "AuditLists") Then
					Directory.CreateDirectory(UserSettings.UserBase & "\" & "AuditLists")
				End If
				If Not Directory.Exists(UserSettings.UserBase & "\" & "Captured Files") Then
					Directory.CreateDirectory(UserSettings.UserBase & "\" & "Captured Files")
				End If
				If Not Directory.Exists(UserSettings.UserBase & "\" & "Databases") Then
					Directory.CreateDirectory(UserSettings.UserBase & "\" & "Databases")
				End If
				If Not Directory.Exists(UserSettings.UserBase & "\" & "Queries" & "\" & "Mine") Then
					Directory.CreateDirectory(UserSettings.UserBase & "\" & "Queries" & "\" & "Mine")
				End If
				If Not Directory.Exists(UserSettings.UserBase & "\" & "Reports") Then
					Directory.CreateDirectory(UserSettings.UserBase & "\" & "Reports")
				End If
				If Not Directory.Exists(UserSettings.UserBase & "\" & "System") Then
					Directory.CreateDirectory(UserSettings.UserBase & "\" & "System")
				End If
			Catch ex As Exception
				Trace.WriteLine("Utils.Main Err -> " & ex.Message)
			End Try

			' Get and process any command line args
			Dim CmdArgs() As String
			' Element 0 is the executable path. It takes part in the loop but matches no switch
			' unless it equals one.
			CmdArgs = Environment.GetCommandLineArgs()

			Dim Index As Integer
			Dim Arg As String
			Dim UpdateDBAndExit As Boolean = False
			Dim ClearFilesAfterImport As Boolean = False
			Dim StartInMinimize As Boolean = False
			' Switches are matched without regard to case. /S and /D consume the following
			' element, for example "/S <connection> /E" sets the connection and then turns on
			' update-and-exit. Unknown arguments are ignored.
			For Index = 0 To CmdArgs.Length - 1
				Arg = CmdArgs(Index)
				Trace.WriteLine("Utils.Main Arg '" & Arg & "'")
				Select Case Arg.ToUpper
					Case "/H", "/?"
						Usage()
						Exit Sub
					Case "/O"
						UserSettings.AutoLoad_OverwriteManual = True
					Case "/U"
						UserSettings.AutoLoad_DeleteFileAfterImport = True
						UserSettings.AutoLoad_RunState = True
					Case "/S"
						' NextArg moves Index past the value so the loop does not treat the value
						' as a switch. A trailing /S with no value gives an empty connection
						' string.
						UserSettings.DataBaseConnection = NextArg(CmdArgs, Index)
					Case "/D"
						UserSettings.InvLocations = NextArg(CmdArgs, Index)
					Case "/E"
						UpdateDBAndExit = True
					Case "/F"
						' NOTE: Ignored - to keep file based DB compatibile
					Case "/M"
						StartInMinimize = True
					Case "/R"
						UserSettings.AutoLoad_DeleteFileAfterImport = True
					Case "/C"
						ClearFilesAfterImport = True
				End Select
			Next

			' First run takes priority over /E, so a first run with /E still shows the wizard and
			' never imports and exits.
			If UserSettings.FirstTimeAppRun Then

				' Delete DockManager.XML
				' NOTE : If not deleted the dockmanager will place windows in the middle of the screen
				'         as the 'Save Settings On Exit' is Off !
				If File.Exists(UserSettings.UserBase & "\DockManager.xml") Then
					Try
						File.Delete(UserSettings.UserBase & "\DockManager.xml")
					Catch ex As Exception
						Trace.WriteLine("Utils.Main Err " & ex.Message)
					End Try
				End If

				' Ask user to register program
				Registration()

				SetupForm = New frmSetupWizard
				' Cancelling the wizard leaves the Try with no main form shown, so the process
				' ends.
				If SetupForm.ShowDialog() <> DialogResult.OK Then
					Trace.WriteLine("Utils.Main Setup Wizard cancelled")
					Exit Try
				End If

				Trace.WriteLine("Utils.Main DBtype = " & SetupForm.DBType.ToString)

				' Set the default database system
				Dim DBType As String = Nothing
				' The wizard's own enum maps to the strings the main form expects. Any other
				' choice leaves DBType as Nothing, and the main form keeps its default.
				Select Case SetupForm.DBType
					Case frmSetupWizard.DBTypeRequired.Jet
						DBType = "JET"
					Case frmSetupWizard.DBTypeRequired.SQLServer
						DBType = "SQLSERVER"
				End Select
				' On first run the main form is never started minimised, whatever /M said.
				RunMainForm(DBType, False)

			ElseIf UpdateDBAndExit Then
				' Headless path: imports every *.inv file from the /D locations and returns
				' without showing the main form.
				LoadInvFilesAndExit(ClearFilesAfterImport)
			Else
				' Delete the toolbarinfo.xml to make sure the one
				' bundled with the console is used. If its left over
				' an older version could still be being used.
				' Remove last bit of path so deletes from parent folder
				Dim BaseFolder As String = Path.GetDirectoryName(UserSettings.UserBase)
				' BaseFolder is UserBase with its last path segment removed. For "C:\Data\User"
				' the file checked is "C:\Data\toolbarinfo.xml".
				Dim TBI As New FileInfo(BaseFolder & "\toolbarinfo.xml")
				If TBI.Exists Then
					TBI.Delete()
				End If

				' Show the main window

				If UserSettings.Option_DoNotShowUpgradeMessages Then
					' With upgrade messages turned off, the upgrade check and its dialog are
					' skipped completely.
					SplashScreenBW.ShowSplashScreen()
					RunMainForm(Nothing, StartInMinimize)
				Else
					' Called only on this path, before the upgrade dialog, so that the dialog uses
					' visual styles.
					Application.EnableVisualStyles()

					' The upgrade dialog appears only when a download is already ready.
					If frmUpgrade.Status = frmUpgrade.eUpgradeStatus.DownloadReady Then
						frmUpgrade.ShowDialog()
					End If

					' When the upgrade dialog started an install, the main form is never shown and
					' Main falls through to exit.
					If frmUpgrade.Installing = False Then
						SplashScreenBW.ShowSplashScreen()
						RunMainForm(Nothing, StartInMinimize)
					End If

				End If

			End If

			Trace.WriteLine("Utils.Main Stopping")

		Catch ex As Exception
			LogError("Utils.Main", ex)
		End Try

		Trace.WriteLine("Utils.Main The END.")

	End Sub

	' This procedure will run the main for with correct DB system.
	' If it needs to display setup wizard it will. If no changes made
	' it will check if the Jet database needs to be compacted.
	Private Sub RunMainForm(ByVal DBType As String, ByVal ShowAsMinimizeAtStartup As Boolean)
		' Shows the main form modally and shows it again each time it closes with a Jet database
		' to compact, so compaction happens while no form holds the database open. A close with no
		' compaction request ends the loop.
		Try
			Dim MainForm As frmMain

			While (True)

				MainForm = New frmMain
				Trace.WriteLine("Utils.RunMainForm XPos " & CStr(UserSettings.Console_XPos))
				Trace.WriteLine("Utils.RunMainForm YPos " & CStr(UserSettings.Console_YPos))
				Trace.WriteLine("Utils.RunMainForm Height " & CStr(UserSettings.Console_Height))
				Trace.WriteLine("Utils.RunMainForm Width " & CStr(UserSettings.Console_Width))

				' Position and size come from the user settings on every pass, so a form reopened
				' after compaction appears where the settings place it.
				MainForm.Left = UserSettings.Console_XPos
				MainForm.Top = UserSettings.Console_YPos
				MainForm.Height = UserSettings.Console_Height
				MainForm.Width = UserSettings.Console_Width
				MainForm.ShowAsMinimizeAtStartup = ShowAsMinimizeAtStartup
				' DBType is non-Nothing only on the first-run path. It tells the new main form
				' which database system the wizard picked.
				If DBType IsNot Nothing Then
					MainForm.InitalDBType = DBType
				End If

				' Run the AuditConsole
				MainForm.ShowDialog()

				' We only get here if settings have been changed via SetupWiz or the jet DB needs compacting
				Trace.WriteLine("Utils.RunMainForm Main form closing")

				' The main form sets CompactJetDBPath to ask for compaction. An empty path means a
				' normal close.
				If MainForm.CompactJetDBPath.Length > 0 Then
					' We must compact the database !!
					Trace.WriteLine("Utils.RunMainForm Compact Jet DB required")
					' Run in a seperate thread to stop AV thinking infection and qurantine compaction tool .... !!
					m_JetDatabaseToCompact = MainForm.CompactJetDBPath
					' The form reference is released before compaction starts, so the loop builds
					' a fresh main form afterwards.
					MainForm = Nothing
					Dim CompactThread As New Threading.Thread(AddressOf CompactWorkerThread)
					CompactThread.Name = "Compact Jet Database"
					' The worker reads m_JetDatabaseToCompact and m_frmCompactingProgress, so both
					' must be set before it uses them. It closes the progress dialog when it
					' finishes.
					m_frmCompactingProgress = New frmCompactingJetDB
					' Started once the dialog shows, as the worker updates and closes it through its window.
					AddHandler m_frmCompactingProgress.Shown, Sub() CompactThread.Start()
					' Modal, so the loop waits here until the worker thread closes the dialog, and
					' then reopens the main form.
					m_frmCompactingProgress.ShowDialog()
				Else
					Trace.WriteLine("Utils.RunMainForm Compact not required")
					Exit While
				End If

				Trace.WriteLine("Utils.RunMainForm Starting again !!")

			End While
		Catch ex As Exception
			LogError("Utils.RunMainForm", ex)
		End Try

	End Sub

#End Region

#Region "OnDomainException"
	''' <summary>
	''' Handler for unhandled exceptions in the AppDomain. It returns early when the object is not
	''' an Exception, ignores thread-abort messages, and otherwise logs with a dialog. If logging
	''' itself fails, a message box is the fallback.
	''' </summary>
	Public Sub OnDomainException(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
		Dim ex As Exception = CType(args.ExceptionObject, Exception)
		Try
			Trace.WriteLine("Utils.OnDomainException Exception")
			If ex Is Nothing Then Return

			' Matched by message text, so the check works only when the runtime reports this exact
			' English text.
			If ex.Message IsNot Nothing AndAlso ex.Message = "Thread was being aborted." Then
				Trace.WriteLine("Utils.OnDomainException " & ex.Message)
				Exit Sub
			End If

			LogError("Utils.OnDomainException", ex)

		Catch err As Exception
			' Reached only when LogError throws, for example when the dialog cannot be shown. The
			' original exception's message is still reported.
			MsgBox("AppDomain problem !!" & ControlChars.NewLine & ex.Message, MsgBoxStyle.Critical)
		End Try
	End Sub
#End Region

#Region "LoadInvFilesAndExit"

	' Special proc for siteprotector agent. If used then it will just update the database and exit
	Public Sub LoadInvFilesAndExit(ByVal ClearFilesAfterImport As Boolean)
		' Runs the /E import. Each *.inv file in every semicolon-separated location is loaded
		' inside its own transaction and committed. The licence is checked after each file, and
		' the database is always shut down at the end. Errors are logged without a dialog because
		' no UI is running.
		Trace.WriteLine("Utils.LoadInvFilesAndExit")

		Dim db As New DBAccess
		Dim InvDirs() As String
		Dim OneInvDir As String
		Try
			' Uses whatever connection is in the user settings, which includes any /S value set by
			' Main.
			db.ConnectionString = UserSettings.DataBaseConnection

			' The loader is created once and reused for every file. Only InvToLoad changes between
			' loads.
			Dim AssetLoader As New LoadAsset(Nothing, "", db, IntPtr.Zero)
			AssetLoader.ClearAssetAfterLoad = ClearFilesAfterImport
			AssetLoader.OverRideManual = UserSettings.AutoLoad_OverwriteManual

			' Set licence details
			SetLicenceDetails()
			' Count the assets already in the database, so that the limit holds from the first file on
			UpdateAssetTotal(db)

			' Split INV Directories, the locations are seperated by a semicolon
			InvDirs = UserSettings.InvLocations.Split(";"c)

			' Loop thru all INV directory(ies)
			For Each OneInvDir In InvDirs
				' If INV directory specified load files
				If (OneInvDir IsNot Nothing AndAlso OneInvDir.Length > 0) Then

					' Loop thru *.INV files
					Dim Files() As FileInfo = Nothing
					' A missing or unreadable directory leaves Files as Nothing, so that location
					' is skipped and the others are still processed.
					Try
						Dim Dir1 As New DirectoryInfo(OneInvDir)
						Files = Dir1.GetFiles("*.inv")
					Catch ex As Exception
						Trace.WriteLine("Utils.LoadInvFilesAndExit" & ex.Message)
					End Try

					If Files IsNot Nothing Then
						Dim OneFile As FileInfo
						For Each OneFile In Files
							' Both names must be non-empty before the file is loaded. The path is
							' rebuilt from the configured location, not from FileInfo.FullName.
							If OneFile.Name.Length > 0 AndAlso OneFile.DirectoryName.Length > 0 Then
								Trace.WriteLine("Utils.LoadInvFilesAndExit '" & OneFile.Name)
								WriteINVTiming("Start -> " & OneFile.Name)
								AssetLoader.InvToLoad = OneInvDir & "\" & OneFile.Name
								' Every file gets its own transaction, so files committed earlier
								' stay committed if a later file fails.
								db.BeginTransaction()
								AssetLoader.LoadINVFile()
								Trace.WriteLine("Utils.LoadInvFilesAndExit Load complete '" & AssetLoader.Result & "'")
								db.Commit()
								WriteINVTiming("Complete -> " & OneFile.Name)
								' Checked after the commit, so the file that reached the limit
								' stays imported. Exit For leaves only this location's file loop,
								' so the remaining locations are still scanned.
								If AssetLoader.LicenceLimitReached Then
									Trace.WriteLine("Utils.LoadInvFilesAndExit Licence limit reached")
									' A file that stopped the loop is never deleted, even with /R
									' or /U.
									Exit For
								End If
								Trace.WriteLine("Utils.LoadInvFilesAndExit Load Inv File '" & OneFile.Name & "' Complete")

								' If required, delete file after import
								If UserSettings.AutoLoad_DeleteFileAfterImport Then
									Try
										' Deletion errors are swallowed, so a locked file stays in
										' place and will be imported again on the next run.
										File.Delete(OneInvDir & "\" & OneFile.Name)
									Catch ex As Exception
									End Try
								End If
							End If
						Next
					End If

				End If
			Next

			Trace.WriteLine("Utils.LoadInvFilesAndExit Complete")

		Catch ex As Exception
			LogError("Utils.LoadInvFilesAndExit", ex, True)

		Finally
			' Runs on success and on failure, so the database is always shut down before the
			' process exits.
			If db IsNot Nothing Then
				db.Shutdown()
			End If

		End Try
	End Sub

#End Region

#Region "Time Inv processing"

	' write INV processing timing info to the file
	Public Sub WriteINVTiming(ByVal Message As String)
		' Appends one timestamped line to the timing log when INV timing is turned on. Every
		' failure is swallowed or logged without a dialog, so timing never interrupts an import.
		Try
			' The check comes before the Static declaration. When timing is off, the log file is
			' never created.
			If Not UserSettings.INVTimingLog Then
				' Not tracing INV processing time
				Exit Sub
			End If

			' INV Timing file, created on first use
			Static m_INVTimingFile As StreamWriter = File.CreateText(UserSettings.INVTimingFileName)

			' The Static writer is built once, on the first call made while timing is on, and kept
			' for the life of the process. The file it creates replaces any existing file at that
			' path.
			If m_INVTimingFile Is Nothing Then
				Exit Sub
			End If

			Dim p As Process = Process.GetCurrentProcess()
			Dim t As Date = Date.Now
			Dim hashCode As Integer = Thread.CurrentThread.GetHashCode()
			' Line layout is "(<process id>.<thread hash, at least three digits>)MM/dd HH:mm:ss
			' <message>". The ")" inside the date pattern is a literal.
			Dim FullText As String = "(" & p.Id & "." & Format(hashCode, "000") & t.ToString(")MM/dd HH:mm:ss ") & Message

			Try
				' Waits up to one second for the writer's lock. If the lock is not obtained, the
				' write still goes ahead without it.
				If (System.Threading.Monitor.TryEnter(m_INVTimingFile, 1000)) Then
					Try
						m_INVTimingFile.WriteLine(FullText.ToCharArray(), 0, FullText.Length)
						m_INVTimingFile.Flush()
					Finally
						System.Threading.Monitor.Exit(m_INVTimingFile)
					End Try
				Else
					m_INVTimingFile.WriteLine(FullText.ToCharArray(), 0, FullText.Length)
					m_INVTimingFile.Flush()
				End If
			Catch ex As Exception
			End Try

		Catch ex As Exception
			LogError("Utils.WriteINVTiming", ex, True)
		End Try
	End Sub

#End Region

#Region "Set Licence Details"

	' Sets the max number of computers allowed from licence
	Public Function SetLicenceDetails() As Boolean
		' Rebuilds every licence-related module field from UserSettings.Licence and the demo lock
		' file, and returns True when the licence is invalid, a demo, expired or rejected. The
		' caps are cMaxDemoUsers by default and after failures, cMaxLimitedUsers after a finished
		' demo, the licence count otherwise, and Integer.MaxValue for "UNLIM".
		Trace.WriteLine("Utils.SetLicenceDetails")
		' Default is the DEMO number of assets
		Dim Title As String = ""
		Dim ExceedLicence As Boolean = False
		Dim LicenceCount As String = Nothing
		' Defaults that apply whenever decoding fails or an exception cuts the method short.
		TotalAssetsAllowed = cMaxDemoUsers
		IsDemo = True
		LicenceExpired = False

		Try
			Dim TheLicensor As String = Nothing
			Dim PostCode As String = Nothing
			Dim ExpiryDate As String = Nothing
			Dim DemoStartDate As String = Nothing

			Dim d As New Licence.Decode
			DefaultReportHeader = "Unlicensed DEMO"

			' Loads the demo start date from the lock file before decoding. When decoding
			' succeeds, this value is overwritten by the licence's creation date and read again
			' from the lock file further down.
			GetDemoExpiryDate(DemoStartDate)
			Dim ErrMsg As String = d.DecodeLicence(UserSettings.Licence)

			' A non-empty error text means decoding failed. The method then keeps the demo cap and
			' IsDemo = True and never builds a "Licensed to" title.
			If ErrMsg.Length > 0 Then
				' Failed to decode licence

				Trace.WriteLine("Utils.SetLicenceDetails Decode failed '" & ErrMsg & "'")
				Title &= "[Invalid License]"
				Dim FormCodeKey As New frmShowMessage
				FormCodeKey.Text = "Licence Code"
				FormCodeKey.Message = "Invalid License"
				' The dialog is owned by the console window once that handle is set. Before then
				' it has no owner.
				If ConsoleWindow_hWnd Is Nothing Then
					FormCodeKey.ShowDialog()
				Else
					FormCodeKey.ShowDialog(ConsoleWindow_hWnd)
				End If
				ExceedLicence = True
			Else
				' Ok
				TheLicensor = d.LicenceDetail.Licensor
				PostCode = d.LicenceDetail.PostCode
				LicenceCount = d.LicenceDetail.LicenceCount
				ExpiryDate = d.LicenceDetail.ExpiryDate
				DemoStartDate = d.LicenceDetail.CreationDate

				' Demo and unlicensed licences skip the expiry-date branch. For them ExpiryDate is
				' read further down as a number of days, not as a date.
				If TheLicensor.IndexOf("UNLICENSED") >= 0 OrElse PostCode.Trim = "DEMO" Then
					ExceedLicence = True
				ElseIf ExpiryDate.Trim.Length = 6 Then
					' ExpiryDate is read as yyMMdd in the 2000s. For example "251231" gives year
					' 2025, month 12, day 31.
					Dim ExpYear As Integer = CInt(ExpiryDate.Substring(0, 2))
					Dim ExpMonth As Integer = CInt(ExpiryDate.Substring(2, 2))
					Dim ExpDay As Integer = CInt(ExpiryDate.Substring(4, 2))
					Dim ExpDateTime As DateTime
					Try
						ExpDateTime = New DateTime(CInt(2000 + ExpYear), ExpMonth, ExpDay)
						' Compared with the current date and time, so a licence stops working at
						' the start of its expiry day.
						If ExpDateTime < DateTime.Now Then
							ExceedLicence = True
							LicenceExpired = True
						End If

						' Licences dated before the fixed cut-off are always treated as expired
						' and limited to the demo cap, whatever count they carry.
						If ExpDateTime < New DateTime(2005, 5, 20) Then
							' We released the new PRO Version of AuditConsole on 21st May 2005
							' Prior to this date we released CD's on the 20th May 2005 with 
							' a license that was limited to 100 users. Some customers used
							' these CD's to install the VIP command set and in turn installing
							' a licence file that had been edited/altered to be 'Unlimited' in
							' terms of users and the number of assets allowed. So now we need to
							' make sure that any license generated before the 20/05/05 REVERT back
							' to the 100 asset restriction BUT make the license expired.
							ExceedLicence = True
							LicenceExpired = True
							LicenceCount = cMaxDemoUsers.ToString
						End If

					Catch ex As Exception
						' An impossible date such as month 13 makes the DateTime constructor
						' throw. The licence is then treated as an expired demo-sized licence.
						Trace.WriteLine("Utils.SetLicenceDetails Bad expire date " & ExpYear & " " & ExpMonth & " " & ExpDay)
						ExceedLicence = True
						LicenceCount = cMaxDemoUsers.ToString
						LicenceExpired = True
					End Try
				End If

				' Lower-cased before building the title, so the title always shows the licensee
				' name in lower case.
				TheLicensor = TheLicensor.Trim.ToLower
				' "UNLIM" must match exactly, in upper case. Any other value is parsed as an
				' integer further down.
				If LicenceCount = "UNLIM" Then
					TotalAssetsAllowed = Integer.MaxValue
				Else
					' The demo trial is checked only when the lock file can be read. Without it, a
					' DEMO licence falls through to its own LicenceCount.
					If PostCode.Trim = "DEMO" AndAlso GetDemoExpiryDate(DemoStartDate) Then
						' This is a DEMO licence, check whether the demo period has run out
						Dim StartYear As Integer = CInt(DemoStartDate.Substring(0, 2))
						Dim StartMonth As Integer = CInt(DemoStartDate.Substring(2, 2))
						Dim StartDay As Integer = CInt(DemoStartDate.Substring(4, 2))
						Dim StartDateTime As New DateTime(CInt(2000 + StartYear), StartMonth, StartDay)
						Dim WhenDateTime As DateTime
						WhenDateTime = StartDateTime.AddDays(Integer.Parse(ExpiryDate))
						If WhenDateTime < Date.Today Then
							' Demo period over - limit the number of assets
							UserSettings.Licence = "EUXp7QzXqOlovaYxNP0xsGV5o/EXqQRpb/GGSGwCb9n7ilmuEjuStLBOQHsFCZfjRtZxoH4c3iuKXuGU6qpu6Lkggrs/HEq5K2rPInCdmQBcP8iLvIo3vXGiCgHiNM6ISf8OQVfJIc0bqt88h57SqeyhK0LqJVWaSzUnEQTXsHdht/HTSa9b+hjx4QmA+X+P+T9VXkf8q7C9hrkJM++iDX19OeXvqUZm/evts2/Vo5wIuOoEMxWmlnMGVH/I6vvwK9/mjgAxT1HOhYVWnTQB7eORHYFcCdzEF5YfbkiwT7ayWM4Id/A0B54CuMyOp1OI3w8jaCNSlDiuKqS5Nig48E=="
							' Once the trial ends, the stored licence is replaced with the fixed
							' value on the line above, and the cap for this session drops to
							' cMaxLimitedUsers.
							LicenceCount = cMaxLimitedUsers.ToString
						Else
							' Locked for DEMO
							LicenceCount = cMaxDemoUsers.ToString
						End If
					End If
					' Throws for a non-numeric count. The catch then leaves TotalAssetsAllowed at
					' the demo cap and the title incomplete.
					TotalAssetsAllowed = Integer.Parse(LicenceCount)
				End If

				' IsDemo becomes False only when the licensee name does not contain "demo", even
				' when the licence is valid and unlimited.
				If TheLicensor.IndexOf("demo") >= 0 Then
					Title &= TheLicensor
				Else
					Title &= "Licensed to: " & TheLicensor
					IsDemo = False
				End If

				' For example, a licensee "acme" with count "250" gives "Licensed to: acme - 250
				' assets".
				If TotalAssetsAllowed = Integer.MaxValue Then
					Title &= " Unlimited assets"
				Else
					Title &= " - " & TotalAssetsAllowed & " assets"
				End If

				' The report header is the title without the fixed prefix added on the next line.
				' The prefixed form becomes the window title.
				DefaultReportHeader = Title
				Title = "galnoFen  - " & Title
			End If

		Catch ex As Exception
			LogError("Utils.SetLicenceDetails", ex)
		End Try

		' Assigned outside the Try, so the console title is always replaced, even with a partial
		' title after an exception.
		ConsoleTitle = Title
		Trace.WriteLine("Utils.SetLicenceDetails " & Title & " Max Assets " & TotalAssetsAllowed)
		' True means the licence is not a full, current licence. The caller uses it only as a
		' flag; the numeric limit is in TotalAssetsAllowed.
		Return ExceedLicence

	End Function

#End Region

#Region "Registration"

	''' <summary>
	''' Runs once per machine: if the demo lock file exists, it returns at once. Otherwise it
	''' creates the lock file, shows the registration form, and sends the details only when the form
	''' returns OK.
	''' </summary>
	Public Sub Registration()
		Try
			Trace.WriteLine("Utils.Registration")

			' Have we already registered
			Dim TheDate As String = Nothing
			' The lock file doubles as the "already registered" marker, so deleting it causes the
			' prompt to appear again.
			If GetDemoExpiryDate(TheDate) Then
				' Already done so exit
				Trace.WriteLine("Utils.Registration Previously registered on this machine")
				Exit Sub
			End If

			' Create a 30 day DEMO on this machine
			CreateDemoKey()

			' The lock file already exists at this point, so cancelling the form does not cause
			' another prompt on the next run.
			Dim frmReg As New frmRegistration
			If frmReg.ShowDialog() <> DialogResult.OK Then
				Trace.WriteLine("Utils.Registration Registration cancelled")
				Exit Sub
			Else
				' Returns at once. The upload runs on a background worker and its result is only
				' traced.
				SendRegistrationDetails()
			End If
		Catch ex As Exception
			LogError("Utils.Registration", ex)
		End Try
	End Sub

	''' <summary>
	''' Copies the registration fields saved by the registration form from UserSettings into a
	''' web-service record, then hands it to a new background worker.
	''' </summary>
	Private Sub SendRegistrationDetails()
		Try
			Dim ThisRegistration As New RegistrationWS.RegistrationRecord
			ThisRegistration.Registrant = UserSettings.Reg_Name
			ThisRegistration.EmailAddress = UserSettings.Reg_Email
			ThisRegistration.Telephone = UserSettings.Reg_Telephone
			ThisRegistration.Country = UserSettings.Reg_Country
			ThisRegistration.NoOfComputers = UserSettings.Reg_NumberOfComputersToAudit
			ThisRegistration.Comment = UserSettings.Reg_WhereDidYouHearAboutUs
			ThisRegistration.Organization = UserSettings.Reg_Organization
			ThisRegistration.Address = UserSettings.Reg_Address
			ThisRegistration.City = UserSettings.Reg_CityState
			ThisRegistration.Postcode = UserSettings.Reg_ZipPostcode
			ThisRegistration.Newsletter = UserSettings.Reg_JoinNewsletterList
			' A new worker is created for each call, which replaces the previous WithEvents
			' reference and its event wiring.
			m_RegistrationBW = New BackgroundWorker
			m_RegistrationBW.RunWorkerAsync(ThisRegistration)
		Catch ex As Exception
			LogError("Utils.SendRegistrationDetails", ex)
		End Try
	End Sub

#End Region

#Region "Compact Jet DB"

	''' <summary>
	''' Set by RunMainForm before the compaction thread can reach ShowDone and Close on it.
	''' </summary>
	Private m_frmCompactingProgress As frmCompactingJetDB
	''' <summary>
	''' Full path of the Jet file to compact. It is written by RunMainForm and read by
	''' CompactWorkerThread.
	''' </summary>
	Private m_JetDatabaseToCompact As String
	''' <summary>
	''' Compacts into "&lt;path&gt;_NEW". On success it renames the original to "&lt;path&gt;_OLD"
	''' and the copy to the original name, so a failed compaction leaves the original untouched. For
	''' "inv.mdb" the files are inv.mdb_NEW and inv.mdb_OLD.
	''' </summary>
	Private Sub CompactWorkerThread()
		Try
			Trace.WriteLine("Utils.CompactWorkerThread Running")

			' First delete OldData, just incase
			Dim OldDBFile As String = m_JetDatabaseToCompact & "_OLD"
			Dim NewDBFile As String = m_JetDatabaseToCompact & "_NEW"

			' Removes an old backup left by an earlier compaction, because the rename below would
			' fail if the file already existed.
			If System.IO.File.Exists(OldDBFile) Then
				System.IO.File.Delete(OldDBFile)
			End If

			' A short pause before compacting, presumably so the main form's connection has
			' released the file.
			System.Threading.Thread.Sleep(1000)

			' Compact Jet DB
			If CompactJetDataBase(m_JetDatabaseToCompact, NewDBFile) Then
				' Directory.Move also renames files. The original is moved aside first so its name
				' is free for the compacted copy.
				System.IO.Directory.Move(m_JetDatabaseToCompact, OldDBFile)
				System.IO.Directory.Move(NewDBFile, m_JetDatabaseToCompact)
			End If

			Trace.WriteLine("Utils.CompactWorkerThread Complete")

		Catch ex As Exception
			Trace.WriteLine("Utils.CompactWorkerThread Err " & ex.Message)
		End Try
		' Using a thread should stop the Anti Virus think this is an acces database infection thingy.
		' The dialog is updated and closed on its own thread: window calls from this worker thread
		' are unsafe (the same pattern hung the v6 import under Mono).
		m_frmCompactingProgress.BeginInvoke(New MethodInvoker(AddressOf m_frmCompactingProgress.ShowDone))
		' Keeps the "done" state visible for two seconds before the dialog closes and RunMainForm
		' continues.
		System.Threading.Thread.Sleep(2000)
		m_frmCompactingProgress.BeginInvoke(New MethodInvoker(AddressOf m_frmCompactingProgress.Close))
	End Sub

#End Region

	''' <summary>
	''' Mono names every other managed process after the runtime (mono-sgen), so another running
	''' copy of this program is found by the program file in that process's command line.
	''' </summary>
	Private Function OtherCopyUnderMono() As Boolean
		Dim ExeName As String = Path.GetFileName(Application.ExecutablePath)
		For Each p As Process In Process.GetProcesses()
			Try
				If p.Id <> Process.GetCurrentProcess.Id AndAlso p.ProcessName.StartsWith("mono") AndAlso _
				 Array.Exists(File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0)), Function(a) Path.GetFileName(a) = ExeName) Then Return True
			Catch ex As Exception
			End Try
		Next
		Return False
	End Function

	''' <summary>
	''' Returns the argument after Index and moves Index onto it. When there is none, it returns an
	''' empty string and leaves Index unchanged.
	''' </summary>
	Private Function NextArg(ByRef Args() As String, ByRef Index As Integer) As String
		Dim g As Integer = Index + 1
		If g >= Args.Length Then
			Return ""
		End If
		Index = Index + 1
		Dim ThisArg As String = Args(g)
		Trace.WriteLine("Utils.NextArg Arg '" & ThisArg & "'")
		Return ThisArg
	End Function

	''' <summary>
	''' Shows the switch list in a message box. Main then exits without starting anything.
	''' </summary>
	Private Sub Usage()
		Dim Message As String
		Trace.WriteLine("Utils.Usage")
		Message = "Usage: AuditConsole [/C] [/D] [/E] [/H] [/M] [/O] [/R] [/S] [/U]" & ControlChars.CrLf & ControlChars.CrLf
		Message &= "   /C   Clear files after import" & ControlChars.CrLf
		Message &= "   /D   Directory to scan for inv files ie 'c:\InvFiles'" & ControlChars.CrLf
		Message &= "   /E   Exit after Inventory is updated" & ControlChars.CrLf
		Message &= "   /H   Help, show this usage screen" & ControlChars.CrLf
		Message &= "   /M   Run minimized" & ControlChars.CrLf
		Message &= "   /O   Overwrite manual fields" & ControlChars.CrLf
		Message &= "   /R   Remove files after import" & ControlChars.CrLf
		Message &= "   /S   Connection String ie :-" & ControlChars.CrLf
		Message &= "        JET : Provider='Microsoft.Jet.OLEDB.4.0';Data Source='C:\Example.mdb';User ID=Admin;Password=;" & ControlChars.CrLf
		Message &= "        SQL : Provider='SQLOLEDB';Data Source='(local)';Initial Catalog='galnofensql';integrated security=SSPI;" & ControlChars.CrLf
		Message &= "   /U   Update database (load inv files)" & ControlChars.CrLf
		MsgBox(Message)
	End Sub

#Region "Check for MSDE"

	' This code is NOT used anymore as the OLEDB client connectivity is Jet/ODBC ONLY !!!!
	Public Function CheckForMSDE() As Boolean
		' Shows a non-modal "please wait" message, tries to open an OLE DB connection to a named
		' instance on this computer, and returns whether the connection opened.
		Trace.WriteLine("Utils.CheckForMSDE")
		Dim DBFound As Boolean = False
		Dim msg As New frmShowMessage
		msg.Text = "MSDE Detection"
		msg.Message = "Checking current MSDE installation status, Please wait"
		msg.StartPosition = FormStartPosition.CenterScreen
		msg.btnOK.Visible = False
		msg.ShowInTaskbar = True

		' DoEvents lets the message paint before the blocking Open call.
		msg.Show()
		Application.DoEvents()

		Try
			Dim ConnectionString As String = ("Provider='SQLOLEDB';Data Source='" & SystemInformation.ComputerName & "\galnoFen';Initial Catalog='GALNOFENSQL';user id=sa;password=YOUR_PASSWORD;")
			Dim oleDBConnection As New System.Data.OleDb.OleDbConnection(ConnectionString)
			' Only whether Open succeeds counts. The connection is closed straight after.
			oleDBConnection.Open()
			oleDBConnection.Close()
			Trace.WriteLine("Utils.CheckForMSDE MSDE Open")
			DBFound = True
		Catch ex As Exception
			Trace.WriteLine("Utils.CheckForMSDE Err " & ex.Message)
		End Try

		msg.Close()
		Return DBFound
	End Function

#End Region

#Region "Error logging"

	''' <summary>
	''' Writes the exception's message, source and stack to the trace. It then shows a modal dialog
	''' unless NoShowMessage is set, which the headless import and background paths use.
	''' </summary>
	Public Sub LogError(ByRef Name As String, ByRef ex As Exception, Optional ByVal NoShowMessage As Boolean = False)
		Trace.WriteLine("")
		Trace.WriteLine(Name & " *** ERROR ***")
		Trace.WriteLine("")
		Trace.WriteLine(Name & " Error " & ex.Message)
		Trace.WriteLine(Name & " Source " & ex.Source)
		Trace.WriteLine(Name & " Stack " & ex.StackTrace)
		Trace.WriteLine("")
		If Not NoShowMessage Then
			Dim m As New frmShowMessage
			m.Text = Name
			m.Message = ex.Message
			m.ShowDialog()
		End If
		Trace.WriteLine("")
	End Sub

#End Region

#Region "Jet File based database information"

	''' <summary>
	''' Creates the Jet database by running JetUtils.exe with
	''' "CreateJetDBFile,&lt;path&gt;,&lt;overwrite&gt;". An exit code of -1 means success and 900
	''' sets NoJet4Installed. Any other code, a timeout after 15 seconds (the process is then
	''' killed), or a start failure all return False.
	''' </summary>
	Public Function CreateJetDBFile(ByVal FilePath As String, ByVal OverWriteDBFile As Boolean, ByRef NoJet4Installed As Boolean) As Boolean
		Trace.WriteLine("Utils.CreateJetDBFile '" & FilePath & "' " & OverWriteDBFile)
		Dim Succeeded As Boolean = False
		NoJet4Installed = False

		' Create empty Jet database in background command to avoid AV birthmark issues !!
		Dim createdb As New ProcessStartInfo
		createdb.FileName = IO.Path.Combine(UserSettings.AppBase, "JetUtils.exe")
		' Mono's process start reads a backslash as an escape and drops it, so the path goes with
		' forward slashes, which Windows reads the same.
		createdb.Arguments = "CreateJetDBFile," & FilePath.Replace("\", "/") & "," & OverWriteDBFile
		createdb.CreateNoWindow = True
		createdb.ErrorDialog = False
		Dim Result As Process = Nothing
		Try
			Result = Process.Start(createdb)
			' WaitForExit returns after 15 seconds even if the process is still running. HasExited
			' then tells a timeout from completion.
			Result.WaitForExit(15000)
			If Result.HasExited Then
				Trace.WriteLine("Utils.CreateJetDBFileCmd complete ExitCode " & Result.ExitCode)
				' -1 is the helper's success code (255 where exit codes are 8-bit). Zero and every
				' other value count as failure.
				If Result.ExitCode = -1 OrElse Result.ExitCode = 255 Then
					Succeeded = True
				Else
					If Result.ExitCode = 900 OrElse Result.ExitCode = (900 And &HFF) Then
						NoJet4Installed = True
					End If
					Succeeded = False
				End If
			Else
				Trace.WriteLine("Utils.CreateJetDBFile Failed to complete in time !!")
				Result.Kill()
			End If
		Catch ex As Exception
			Trace.WriteLine("Utils.CreateJetDBFile Err " & ex.Message)
		Finally
			If Not (Result Is Nothing) Then
				Result.Close()
				Result = Nothing
			End If
		End Try
		Return Succeeded
	End Function

	Public Function ReMakeJetDBLinks(ByVal LinkMaster As String, ByVal LinkFileName As String) As Boolean
		Trace.WriteLine("Utils.ReMakeJetDBLinks '" & LinkMaster & "' '" & LinkFileName & "'")
		Dim Succeeded As Boolean = False

		' Remake Jet database links in background command to avoid AV birthmark issues !!
		Dim MakePassword As New ProcessStartInfo
		MakePassword.FileName = IO.Path.Combine(UserSettings.AppBase, "JetUtils.exe")
		MakePassword.Arguments = "ReMakeJetDBLinks," & LinkMaster.Replace("\", "/") & "," & LinkFileName.Replace("\", "/")
		MakePassword.CreateNoWindow = True
		MakePassword.ErrorDialog = False
		Dim Result As Process = Nothing
		Try
			Result = Process.Start(MakePassword)
			Result.WaitForExit(15000)
			If Result.HasExited Then
				Trace.WriteLine("Utils.ReMakeJetDBLinksCmd complete ExitCode " & Result.ExitCode)
				If Result.ExitCode = -1 OrElse Result.ExitCode = 255 Then
					Succeeded = True
				Else
					Succeeded = False
				End If
			Else
				Trace.WriteLine("Utils.ReMakeJetDBLinks Failed to complete in time !!")
				Result.Kill()
			End If
		Catch ex As Exception
			Trace.WriteLine("Utils.ReMakeJetDBLinks Err " & ex.Message)
		Finally
			If Not (Result Is Nothing) Then
				Result.Close()
				Result = Nothing
			End If
		End Try
		Return Succeeded
	End Function

	''' <summary>
	''' Compacts SourceFileName into a new DestFileName through JRO. It returns False on any error,
	''' including when the destination already exists, and leaves the source unchanged.
	''' </summary>
	Public Function CompactJetDataBase(ByVal SourceFileName As String, ByVal DestFileName As String) As Boolean
		Trace.WriteLine("Utils.CompactJetDataBase '" & SourceFileName & "' '" & DestFileName & "'")
		Dim Succeeded As Boolean = False
		Try
			Dim sourceConn As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", SourceFileName)
			' Engine Type=5 writes the compacted copy in Jet 4.0 format.
			Dim destConn As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Jet OLEDB:Engine Type=5", DestFileName)
			Dim dbEngine As New JRO.JetEngine()
			dbEngine.CompactDatabase(sourceConn, destConn)
			Succeeded = True

		Catch ex As Exception
			Trace.WriteLine("Utils.CompactJetDataBase Err " & ex.Message)
		Finally
		End Try

		Return Succeeded

	End Function

#End Region

#Region "DeleteSWPackage"

	''' <summary>
	''' Removes a dictionary package and everything keyed to it, then detaches file matches that
	''' pointed to it instead of deleting them. Each statement runs separately, so a failure
	''' part-way leaves the earlier deletes in place.
	''' </summary>
	Public Function DeleteSWPackage(ByRef db As DBAccess, ByVal AID As Integer) As Boolean
		' Delete from SWPackage and related data from dependant tables

		Trace.WriteLine("Utils.DeleteSWPackage AID " & AID)
		Try
			' Delete From SWpackage
			Dim SQL As String = "DELETE FROM SWPackage WHERE AID = " & AID
			' Package ids are integers, so they are concatenated straight into the SQL.
			db.ExecuteNonQuery(SQL)

			' Delete any signature data
			SQL = "DELETE FROM SWSignatureData WHERE AID = " & AID
			db.ExecuteNonQuery(SQL)

			' Delete from SWLicenceCounts table as there is no SW package
			SQL = "DELETE FROM SWLicenceCounts WHERE PAID = " & AID
			db.ExecuteNonQuery(SQL)

			' Now update only_identifying field in win32filefound table to "False"
			SQL = "UPDATE Win32FilesFound SET Win32FilesFoundPAID = 0, Win32FilesFoundCommon = 0, Win32FilesFoundIdentifying = 0 WHERE Win32FilesFoundPAID = " & AID
			' The found-file rows stay. Their package link and the common and identifying flags
			' are reset to 0, so the files show as unmatched.
			db.ExecuteNonQuery(SQL)

		Catch ex As Exception
			LogError("Utils.DeleteSWPackage", ex)
		End Try
	End Function

#End Region

#Region "Manual add asset"
	''' <summary>
	''' Adds a manually entered asset plus its Admin row. It returns an empty string on success,
	''' otherwise a message: a missing id, an id already in use, or the database error text. Every
	''' string value has its quotes doubled before it goes into the SQL.
	''' </summary>
	Public Function ManualAddAsset( _
		ByRef db As DBAccess, _
		ByVal AssetID As String, _
		ByVal AssetType As String, _
		ByVal PrimaryLogin As String, _
		ByVal PrimaryFullName As String, _
		ByVal SecondaryLogin As String, _
		ByVal SecondaryFullName As String, _
		ByVal DeptID As String, _
		ByVal ProjectID As String, _
		ByVal BuildingNo As String, _
		ByVal RoomNo As String) As String

		Try
			Dim AdditionalMsg As String = ""
			' Only an empty AssetID is rejected. Whitespace-only ids are accepted.
			If AssetID.Length = 0 Then
				AdditionalMsg = "AssetID not set"
				Return AdditionalMsg
			End If

			' Check AID is not already in use
			Dim Cnt As Integer = CInt( _
				db.ExecuteScalar( _
					"SELECT COUNT(*) FROM Asset WHERE AssetID = " & _
						"'" & AssetID.Replace("'", "''") & "'"))
			' The duplicate check runs first, so the AID read back after the insert belongs to
			' this asset only.
			If Cnt > 0 Then
				AdditionalMsg = "AssetID is already in use!"
				Return AdditionalMsg
			End If

			' Generic (unamed) equipment
			Dim SQLCmd As String = _
				"INSERT INTO Asset(AssetID, NetworkAudit, AssetType) " & _
					"VALUES('" & AssetID.Replace("'", "''") & "', 0, '" & AssetType.Replace("'", "''") & "')"
			' NetworkAudit = 0 marks the asset as not network audited. The type is stored as
			' given, so "GenEqpt" assets are left out of the licence count.
			db.ExecuteNonQuery(SQLCmd)

			' Need to get the AID we've just created
			Dim AID As Integer = CInt( _
				db.ExecuteScalar( _
					"SELECT AID FROM Asset WHERE AssetID = " & _
						"'" & AssetID.Replace("'", "''") & "'"))

			' Now create an entry for this asset in the admin table
			SQLCmd = _
				"INSERT INTO Admin(AID, AssetID, PrimaryLogin, " & _
					"PrimaryFullName, SecondaryLogin, SecondaryFullName, " & _
					"DeptID, ProjectID, BuildingNo, RoomNo) " & _
					"VALUES(" & AID & ",'" & AssetID.Replace("'", "''") & "','" & _
						PrimaryLogin.Replace("'", "''") & "','" & _
						PrimaryFullName.Replace("'", "''") & "','" & _
						SecondaryLogin.Replace("'", "''") & "','" & _
						SecondaryFullName.Replace("'", "''") & "','" & _
						DeptID.Replace("'", "''") & "','" & _
						ProjectID.Replace("'", "''") & "','" & _
						BuildingNo.Replace("'", "''") & "','" & _
						RoomNo.Replace("'", "''") & "')"
			db.ExecuteNonQuery(SQLCmd)

			' An empty string here means success. Callers tell success from failure only by the
			' length of the string.
			Return AdditionalMsg

		Catch ex As Exception
			Dim Message As String = ex.Message
			Trace.WriteLine("Utils.ManualAddAsset Err " & ex.Message)
			Return Message
		End Try

	End Function

#End Region

#Region "Delete an asset"

	''' <summary>
	''' Removes an asset's rows. With DeleteAllAssetRefs = False (refresh before re-import), the
	''' Asset, Admin, Changes, UserDefined and Win32_Logins rows stay. AssetRefreshImport = True
	''' also keeps user-group links. Unlike most helpers here, errors are traced and re-thrown.
	''' </summary>
	Public Function DeleteAID( _
		ByRef db As DBAccess, _
		ByVal AID As Integer, _
		ByVal hWnd As IntPtr, _
		Optional ByVal DeleteAllAssetRefs As Boolean = True, _
		Optional ByVal AssetRefreshImport As Boolean = False) As Boolean

		Trace.WriteLine("Utils.DeleteAID AID " & AID)
		Dim Ret As Boolean = False
		Try
			Dim TableName As String
			Dim Script As String
			Dim DT As New DataTable
			Dim Row As DataRow
			Dim DeleteTable As Boolean
			Dim UGPValue As String
			Dim SQL As String
			' These three tables are cleared in the separate loop below, whatever the asset-type
			' map lists. Admin is cleared only when every reference is removed.
			Dim TablesToIgnore() As String = New String() { _
				"Win32FilesFound", _
				"Win32DrivesSummary", _
				"Admin" _
				}

			' Get asset ID
			UGPValue = CStr(db.ExecuteScalar("SELECT AssetID FROM Asset WHERE AID = " & AID))
			' Remove last part 
			UGPValue = UGPValue.Substring(UGPValue.LastIndexOf("\"c) + 1)

			' Remove asset references from asset specific tables
			SQL = "SELECT TableName FROM ctlAssetTableMap WHERE AssetType IN (SELECT AssetType FROM Asset WHERE AID = " & AID & ")"

			' ctlAssetTableMap lists the tables used by this asset's type, so only those tables
			' are searched for its AID.
			db.FillDataTable(SQL, DT)

			' The AssetID read above, for example "DOMAIN\PC01", was cut to "PC01". That short
			' name is used below to match user-group property values.
			For Each Row In DT.Rows
				TableName = CStr(Row(0))
				DeleteTable = False

				' The only tables left in this datatable that do not
				' contain an AssetType column are :-
				'
				' Win32FileMatch		- global lookup fields
				' Win32ApplicationType	- global lookup fields (AssetType based data)
				' Win32DrivesSummary	- generic AssetType data
				' Win32FilesFound		- generic AssetType data with only sum row stored
				' Win32LogicalDisk		- generic AssetType data
				' Win32Partition			- generic AssetType data
				' UserDefined			- generic AssetType data
				' Win32FileMatchChanges - generic AssetType data for holding changes to file match tbl.
				' Win32PerfCounters_PerfRawData_Tcpip_TCPv4 - generic AssetType data
				' linuxdisk

				Select Case TableName.ToUpper

					' With DeleteAllAssetRefs True, the flag set after this Select overrides the
					' keep decisions for UserDefined and Win32_Logins. Those tables are kept only
					' on a refresh.
					Case "USERDEFINED"
						' Do not delete UserDefined fields
						' UserDefined fields must be "static" and not change with each audit
						' of an asset.

					Case "WIN32_LOGINS"
						' Do not delete win32_logins tables across all assets.
						' The LicUsered report uses this data to report what assets are being used
						' Delete win32_logins table data will make the data in appsummary inaccurate
						' win32_machineuserassignments table does not contain AssetID or AID column !

					Case Else
						DeleteTable = True

				End Select

				If DeleteAllAssetRefs Then
					DeleteTable = True
				End If

				' Do not delete data from these tables
				If TableName.ToUpper = "WIN32FILEMATCH" Then
					' Win32FileMatch is never cleared per asset, even on a full delete.
					' UpdateWin32FileMatch rebuilds it separately.
					DeleteTable = False
				End If

				If DeleteTable Then
					Script = "DELETE FROM " & TableName & " WHERE AID = " & AID
					db.ExecuteNonQuery(Script)
				End If

			Next

			' Remove asset references from an asset that need to be removed
			For Each TableName In TablesToIgnore
				' Win32FilesFound and Win32DrivesSummary are cleared on every call. Admin is
				' cleared only on a full delete, so manual admin details survive a refresh.
				If DeleteAllAssetRefs Or (Not TableName.ToUpper = "ADMIN") Then
					Script = "DELETE FROM " & TableName & " WHERE AID = " & AID
					db.ExecuteNonQuery(Script)
				End If
			Next

			' Asset is deleted last, after every table that points to it.
			If DeleteAllAssetRefs Then
				db.ExecuteNonQuery("DELETE FROM Changes WHERE AID = " & AID)
				db.ExecuteNonQuery("DELETE FROM Win32FileMatchChanges WHERE AID = " & AID)
				db.ExecuteNonQuery("DELETE FROM Asset WHERE AID = " & AID)
			End If

			' Delete license count if present
			db.ExecuteNonQuery("DELETE FROM SWLicenceCounts WHERE AID = " & AID)

			' Delete html cache files
			Dim SSFile As String = UserSettings.UserBase & UserSettings.AssetSummaryCache & "\" & AID & ".html"
			' Removes the cached summary pages for this asset, named "<AID>.html" and "<AID>.sql",
			' so a stale summary is never shown again. A failed delete is only traced.
			If File.Exists(SSFile) Then
				' Delete needs to boost the file type up to FileIO permission class
				' which again boosts it up to 'unrestricted' which in turn demanded
				' an 'unrestricted' permission set. Therefore the assembly must have
				' full trust. We changed the setting in the Visual Studio by selecting
				' FULL in the permission wizard and redeploying the application.
				' This gave full trust (no restrictions) and when deleting cached files
				' are OK. We also added the Console as a trusted application on our
				' local intranet policy, this has not been tested in the live 
				' env so at the moment we will leave well alone !!
				Try
					File.Delete(SSFile)
				Catch ex As Exception
					Trace.WriteLine("Utils.DeleteAID Delete failed '" & SSFile & "' " & ex.Message)
				End Try
			End If

			' Now with .sql files
			SSFile = UserSettings.UserBase & UserSettings.AssetSummaryCache & "\" & AID & ".sql"
			If File.Exists(SSFile) Then
				Try
					File.Delete(SSFile)
				Catch ex As Exception
					Trace.WriteLine("Utils.DeleteAID Delete failed '" & SSFile & "' " & ex.Message)
				End Try
			End If

			' Tell the main form to reload all assets
			If hWnd <> IntPtr.Zero Then
				' Posted only when a window handle is given, so batch callers can pass IntPtr.Zero
				' and skip the refresh.
				API.PostMessage(hWnd, WM_TREE_REFRESH_REQUIRED, 0, 0)
			End If

			' REMOVE FROM USERGROUPS
			If Not AssetRefreshImport Then
				' User-group property values are matched with LIKE on the short asset name. Any
				' property whose value merely contains that name is also removed.
				db.ExecuteNonQuery("DELETE FROM UserGroupAssets WHERE AID = " & AID)
				db.ExecuteNonQuery("DELETE FROM UserGroupProperties WHERE FieldValue LIKE '%" & UGPValue.Replace("'", "''") & "%'")
			End If

			Ret = True

		Catch ex As Exception
			Trace.WriteLine("Utils.DeleteAID Err " & ex.Message)
			' Re-thrown so that a caller running inside a transaction can roll back. Ret is
			' returned only on success.
			Throw
		End Try
		Return Ret
	End Function

#End Region

	''' <summary>
	''' Removes rows that are equal in both tables, comparing every column of dtCurrent as text with
	''' nulls read as "". Each matched pair is removed from both tables, so afterwards dtCurrent
	''' holds only rows that went away and dtNew only rows that were added.
	''' </summary>
	Public Sub RemoveEqualRows(ByRef dtCurrent As DataTable, ByRef dtNew As DataTable)
		Dim Column As Integer
		Dim sCur As String
		Dim sNew As String
		Dim ColLoop As Integer
		Dim RowLoop As Integer
		Dim DelArray As New ArrayList
		Dim RowsDifferent As Boolean
		Try
			' Find rows in dtCurrent that are also in dtNew
			For ColLoop = 0 To dtCurrent.Rows.Count - 1
				' ColLoop walks the rows of dtCurrent. With an empty dtNew, RowsDifferent stays
				' True and nothing is removed.
				RowsDifferent = True
				For RowLoop = 0 To dtNew.Rows.Count - 1
					RowsDifferent = False
					For Column = 0 To dtCurrent.Columns.Count - 1
						' Columns are compared by position over dtCurrent's width, so dtNew must
						' have at least as many columns in the same order.
						If dtCurrent.Rows(ColLoop).IsNull(Column) Then
							sCur = ""
						Else
							sCur = CStr(dtCurrent.Rows(ColLoop)(Column))
						End If
						If dtNew.Rows(RowLoop).IsNull(Column) Then
							sNew = ""
						Else
							sNew = CStr(dtNew.Rows(RowLoop)(Column))
						End If
						If sCur <> sNew Then
							RowsDifferent = True
							Exit For
						End If
					Next
					' If all columns the same then stop looking
					If Not RowsDifferent Then
						Exit For
					End If
				Next
				' A match found in dtNew is deleted and accepted straight away. That takes it out
				' of the collection, so it cannot match a second identical row in dtCurrent. Two
				' equal rows on each side pair off one to one.
				If Not RowsDifferent Then
					DelArray.Add(ColLoop)
					dtNew.Rows(RowLoop).Delete()
					dtNew.AcceptChanges()
				End If
			Next

			' Delete rows from existing data table 
			For Each ColLoop In DelArray
				' dtCurrent rows are only marked deleted here, so the collected indexes stay valid
				' until the AcceptChanges after the loop.
				dtCurrent.Rows(ColLoop).Delete()
			Next
			dtCurrent.AcceptChanges()

		Catch ex As Exception
			LogError("Utils.RemoveEqualRows", ex)
		End Try
	End Sub

#Region "Update win32filematch table"

	''' <summary>
	''' Rebuilds the whole Win32FileMatch table from the packages linked to one asset's licence
	''' counts. The table is emptied first, so afterwards it holds only that asset's packages, with
	''' package names decrypted.
	''' </summary>
	Public Function UpdateWin32FileMatch(ByVal db As DBAccess, ByVal AID As Integer) As Boolean
		Trace.WriteLine("Utils.UpdateWin32FileMatch")
		Dim Succeeded As Boolean = False

		Try
			Dim Script As String
			Dim dtSWPackage As DataTable
			Dim Row As DataRow

			' Firstly delete entries now
			db.ExecuteNonQuery("DELETE FROM Win32FileMatch")

			dtSWPackage = New DataTable
			Script = "SELECT SWPackage.CryPackage,SWPackage.MajorVersion,SWPackage.MinorVersion,SWPackage.Company " & _
				"FROM SWLicenceCounts INNER JOIN SWPackage ON SWLicenceCounts.PAID = SWPackage.AID " & _
				"WHERE SWLicenceCounts.AID = " & AID
			' Joins the licence counts to the dictionary so that each row carries the encrypted
			' package name plus version and company.
			db.FillDataTable(Script, dtSWPackage)
			For Each Row In dtSWPackage.Rows
				' EnDeCrypt reverses itself, so applying it to the stored name gives plain text.
				' Quotes are doubled after decoding.
				Script = "INSERT INTO Win32FileMatch(SWPacPackage,SWPacMajor,SWPacMinor,SWPacCompany) " & _
					"VALUES ('" & EnDeCrypt(CStr(Row(0))).Replace("'", "''") & _
					"','" & CStr(Row(1)).Replace("'", "''") & _
					"','" & CStr(Row(2)).Replace("'", "''") & _
					"','" & CStr(Row(3)).Replace("'", "''") & "')"
				db.ExecuteNonQuery(Script)
			Next
			Succeeded = True

		Catch ex As Exception
			LogError("Utils.UpdateWin32FileMatch", ex)
		End Try

		Return Succeeded
	End Function

#End Region

#Region "GetOrAddSWPackage"

	''' <summary>
	''' Returns the dictionary id for a company, package and version, and inserts the package when
	''' it is missing. Package names are stored and searched in their EnDeCrypt form. It returns -1
	''' when both lookups fail or an error occurs. When sw is given, every statement and the result
	''' are written to it.
	''' </summary>
	Public Function GetOrAddSWPackage( _
		ByRef db As DBAccess, _
		ByVal Manufacture As String, _
		ByVal PackageName As String, _
		ByVal MajorVersion As String, _
		ByVal MinorVersion As String, _
		ByVal ProtectedPackage As Integer, _
		ByRef sw As System.IO.StreamWriter) As Integer

		Dim msg As String
		msg = "'" & Manufacture & "' '" & PackageName & _
			"' '" & MajorVersion & "' '" & MinorVersion & "'"
		Trace.WriteLine("Utils.btnCancel_Click " & msg)
		If sw IsNot Nothing Then sw.WriteLine(msg)

		' -1 is the "not found or failed" result the callers receive.
		Dim PAID As Integer = -1
		Try
			Dim SQLRet As String
			Dim Script As String
			Dim InsertScript As String

			' Check to see if package already exists
			Script = "SELECT AID FROM SWPackage WHERE Company = '" & Manufacture.Replace("'", "''") & _
				  "' AND CryPackage = '" & EnDeCrypt(PackageName).Replace("'", "''") & _
				  "' AND MajorVersion = '" & MajorVersion.Replace("'", "''") & _
				  "' AND MinorVersion = '" & MinorVersion.Replace("'", "''") & "' "
			If sw IsNot Nothing Then sw.WriteLine(Script)
			' A null or empty result means no match, so the insert path runs.
			SQLRet = db.ExecuteScalar(Script)
			If SQLRet IsNot Nothing AndAlso SQLRet.Length > 0 Then
				' Yes it does so return AID of found package entry
				PAID = CInt(SQLRet)
				Exit Try
			End If

			InsertScript = "INSERT INTO SWPackage(" & _
				  "Company, " & _
				  "CryPackage, " & _
				  "MajorVersion, " & _
				  "MinorVersion, " & _
				  "Protected" & _
				  ") VALUES('" & _
						   Manufacture.Replace("'", "''") & "', '" & _
						   EnDeCrypt(PackageName).Replace("'", "''") & "', '" & _
						   MajorVersion.Replace("'", "''") & "', '" & _
						   MinorVersion.Replace("'", "''") & "',  " & ProtectedPackage & ")"
			If sw IsNot Nothing Then sw.WriteLine(InsertScript)
			' The insert gives no id back, so the same SELECT is run again afterwards to fetch it.
			db.ExecuteNonQuery(InsertScript)

			' Read back using unencrypted data as SQL commands are encrypted before
			' sending them to the database
			If sw IsNot Nothing Then sw.WriteLine(Script)
			SQLRet = db.ExecuteScalar(Script)
			If SQLRet IsNot Nothing AndAlso SQLRet.Length > 0 Then
				' Yes it does so return AID of found package entry
				PAID = CInt(SQLRet)
			End If

		Catch ex As Exception
			If sw IsNot Nothing Then sw.WriteLine(msg)
			LogError("Utils.btnCancel_Click", ex)
		End Try

		msg = "AID = " & PAID
		If sw IsNot Nothing Then sw.WriteLine(msg)
		Trace.WriteLine("Utils.btnCancel_Click " & msg)

		' The id is also written to sw and the trace, which gives a record of each lookup.
		Return PAID

	End Function

#End Region

#Region "Decrypt fields"

	''' <summary>
	''' Drops the AID, RowID and SAID columns, in any letter case, so that reports and grids do not
	''' show internal keys.
	''' </summary>
	Public Sub RemoveInternalFields(ByRef dt As DataTable)
		' Remove AID, RowID and SAID fields
		Try
			Dim Found As Boolean
			Dim i As Integer
			Dim Col As String
			' The column list is scanned again from the start after each removal, because removing
			' a column shifts the indexes of the ones after it.
			Do
				Found = False
				For i = 0 To dt.Columns.Count - 1
					Col = dt.Columns(i).ColumnName.ToLower
					If Col = "aid" Or Col = "rowid" Or Col = "said" Then
						dt.Columns.Remove(Col)
						Found = True
						Exit For
					End If
				Next
				If Not Found Then
					Exit Do
				Else
					dt.AcceptChanges()
				End If
			Loop
			dt.AcceptChanges()
		Catch ex As Exception
			LogError("Utils.DecryptFields", ex)
		End Try
	End Sub

	''' <summary>
	''' Decodes the CryPackage column, in any letter case, in place so that package names can be
	''' read. Null cells stay null.
	''' </summary>
	Public Sub DecryptFields(ByRef dt As DataTable)
		' Decrypt appropriate fields
		Try
			Dim Column As DataColumn
			Dim ColLoop As Integer
			Dim Col As String
			Dim Row As DataRow
			dt.AcceptChanges()
			For ColLoop = 0 To dt.Columns.Count - 1
				Column = dt.Columns(ColLoop)
				Col = Column.ColumnName.ToLower
				' Only this column holds encoded text. Every other column is left as it is.
				If Col = "crypackage" Then
					For Each Row In dt.Rows
						If Not Row.IsNull(ColLoop) Then
							Row(ColLoop) = EnDeCrypt(CStr(Row(ColLoop)))
						End If
					Next
				End If
			Next
			dt.AcceptChanges()
		Catch ex As Exception
			LogError("Utils.DecryptFields", ex)
		End Try
	End Sub

#End Region

#Region "EnDeCrypt"

	' This function encrypts/decrypts a string using a letter key Method.
	Public Function EnDeCrypt(ByVal s As String) As String
		Dim c As Integer
		Dim i As Integer
		Dim ss As String

		'Take a string and perform a ROT13 on it (shifts the letters by 13 places
		'to the right.  Since there are 26 letters, performing the routine again will return
		'to the original value).

		ss = ""

		' Letters move 13 places within their own case, for example "Abc" gives "Nop" and "Nop"
		' gives "Abc" again. Digits and symbols pass through unchanged. An empty string returns
		' empty.
		For i = 0 To s.Length - 1
			c = Asc(s.Substring(i, 1))
			' For 'z' (122): (122 - 84) Mod 26 = 12, plus 97 gives 109, 'm'.
			If c > 96 And c < 123 Then
				c = (c - 84) Mod 26 + 97
			End If
			' Runs after the lower-case step, but a shifted lower-case letter stays in 97 to 122,
			' so no character is shifted twice.
			If c > 64 And c < 91 Then
				c = (c - 52) Mod 26 + 65
			End If
			ss = ss & Chr(c)
		Next

		Return ss

	End Function

#End Region

#Region "InternetOK"

	''' <summary>
	''' Connectivity probe: one HTTP GET to a fixed web address. It returns True only for status
	''' 200; any web or other exception returns False.
	''' </summary>
	Public Function InternetOK() As Boolean
		Trace.WriteLine("Utils.InternetOK")
		Dim Ok As Boolean = False

		Try
			Dim Req As HttpWebRequest = CType(WebRequest.Create(My.Settings.AuditConsole_WebSite), HttpWebRequest)
			Dim Resp As HttpWebResponse = CType(Req.GetResponse(), HttpWebResponse)
			Req.Abort()
			' The request is aborted before the status is read. The response object is not closed.
			If Resp.StatusCode = HttpStatusCode.OK Then
				Ok = True
			Else
				Trace.WriteLine("Utils.InternetOK StatusCode = " & CInt(Resp.StatusCode))
			End If
		Catch oExcept As WebException
			Trace.WriteLine("Utils.InternetOK Err " & oExcept.Message)
		Catch ex As Exception
			Trace.WriteLine("Utils.InternetOK Err " & ex.Message)
		End Try

		Trace.WriteLine("Utils.InternetOK -> " & Ok)

		Return Ok

	End Function

#End Region

#Region "ClearSoftwareDictionary"
	''' <summary>
	''' Deletes every dictionary package and signature, but only after the user answers Yes. Returns
	''' True only when the deletes ran.
	''' </summary>
	Public Function ClearSoftwareDictionary(ByRef db As DBAccess) As Boolean
		' Delete the software dictionary
		Trace.WriteLine("Utils.ClearSoftwareDictionary")
		Dim Ret As Boolean = False
		Try
			Dim Frm As New frmYesNo
			Frm.Text = "Delete software dictionary"
			Frm.Message = "You are about to PERMANENTLY delete all of the software dictionary. Are you sure?"
			' Any answer other than Yes returns False and changes nothing.
			If Frm.ShowDialog() = DialogResult.Yes Then
				Trace.WriteLine("Utils.ClearSoftwareDictionary OK do it")
				db.ExecuteNonQuery("DELETE FROM SWPackage")
				db.ExecuteNonQuery("DELETE FROM SWSignatureData")
				Ret = True
			End If
		Catch ex As Exception
			LogError("Utils.ClearSoftwareDictionary", ex)
		End Try
		Return Ret
	End Function

#End Region

#Region "My SPLIT"

	''' <summary>
	''' Splits on SplitChar, reading a doubled separator as an escaped literal. With ',': "a,,b,c"
	''' gives {"a,b","c"}, and "a,b," gives {"a","b",""}.
	''' </summary>
	Public Function MySplit(ByVal StringToSplit As String, ByVal SplitChar As Char) As String()
		Trace.WriteLine("Utils.MySplit")

		Dim strings As New ArrayList
		Dim Index As Integer
		Dim Len As Integer = StringToSplit.Length
		Dim LastStartIndex As Integer = 0

		Dim Output() As String
		Dim ThisString As String = ""

		' ThisString builds up across escaped separators until a single separator, or the end of
		' the string, finishes the piece.
		Do
			Index = StringToSplit.IndexOf(SplitChar, LastStartIndex)
			If Index = -1 Then
				ThisString &= StringToSplit.Substring(LastStartIndex)
				strings.Add(ThisString)
				Exit Do
			End If

			' A trailing separator ends the current piece and adds an empty final element. Without
			' this check, Chars(Index + 1) below would read past the end of the string.
			If Index = Len - 1 Then
				ThisString &= StringToSplit.Substring(LastStartIndex, Index - LastStartIndex)
				strings.Add(ThisString)
				strings.Add("")
				Exit Do
			End If

			' The escaped pair adds a comma, whatever SplitChar is, and the scan skips both
			' characters.
			If StringToSplit.Chars(Index + 1) = SplitChar Then
				ThisString &= StringToSplit.Substring(LastStartIndex, Index - LastStartIndex) & ","
				LastStartIndex = Index + 2
			Else
				ThisString &= StringToSplit.Substring(LastStartIndex, Index - LastStartIndex)
				strings.Add(ThisString)
				ThisString = ""
				LastStartIndex = Index + 1
			End If
		Loop

		' An empty input still gives one element, an empty string, because the first IndexOf
		' returns -1.
		ReDim Output(strings.Count - 1)
		For Index = 0 To strings.Count - 1
			Output(Index) = CType(strings(Index), String)
		Next

		Return Output

	End Function

#End Region

#Region "Demo"

	''' <summary>
	''' Creates the demo lock file the first time, holding the current date as yyMMdd, and returns
	''' True. After that it returns True only while no more than 30 days have passed since that
	''' date. Read errors also return False.
	''' </summary>
	Public Function CreateDemoKey() As Boolean
		Trace.WriteLine("Utils.CreateDemoKey")
		Dim Succeeded As Boolean = False
		Dim bw As BinaryWriter = Nothing
		Dim br As BinaryReader = Nothing
		Try
			' Kept in the Windows system folder, so writing it can fail without administrative
			' rights. Failures are swallowed and False is returned.
			Dim KeyPath As String = Environment.SystemDirectory & "\" & cLicenseLockFile
			If Not File.Exists(KeyPath) Then
				' Create the DEMO key file
				bw = New BinaryWriter(File.Create(KeyPath))
				' BinaryWriter writes the string with a length prefix, which is why
				' GetDemoExpiryDate and the check below read it back with ReadString.
				bw.Write(Date.Now.ToString("yyMMdd"))
				bw.Flush()
				bw.Close()
				bw = Nothing

				' Make the file some days old
				File.SetCreationTime(KeyPath, Date.Now.Subtract(New TimeSpan(300, 0, 0, 0)))
				' Only the file's time stamps are moved back 300 days. The date stored inside the
				' file stays the real creation date.
				File.SetLastAccessTime(KeyPath, Date.Now.Subtract(New TimeSpan(300, 0, 0, 0)))
				File.SetLastWriteTime(KeyPath, Date.Now.Subtract(New TimeSpan(300, 0, 0, 0)))
			Else
				' Check whether the 30 day trial is over
				br = New BinaryReader(File.OpenRead(KeyPath))
				' The stored yyMMdd is read as a date in the 2000s. For example "250101" gives a
				' trial that counts as over from the 1st of February onward.
				Dim TheDateString As String = br.ReadString
				Dim TheYear As Integer = CInt(TheDateString.Substring(0, 2))
				Dim TheMonth As Integer = CInt(TheDateString.Substring(2, 2))
				Dim TheDay As Integer = CInt(TheDateString.Substring(4, 2))
				Dim TheDate As New Date(CInt(2000 + TheYear), TheMonth, TheDay)
				Dim TheNewDate As Date = TheDate.AddDays(30)
				If TheNewDate < Date.Today Then
					' Demo is over !!
					Exit Try
				End If
			End If

			' Reached when the file was just created or the 30 days have not yet run out.
			Succeeded = True

		Catch ex As Exception
		Finally
			If bw IsNot Nothing Then
				bw.Close()
			End If
			If br IsNot Nothing Then
				br.Close()
			End If
		End Try
		Return Succeeded
	End Function

#End Region

#Region "GetDemoExpiryDate"

	''' <summary>
	''' Reads the demo start date (yyMMdd) from the lock file into DemoStartDate and returns True. A
	''' missing file or a read error returns False and leaves the argument unchanged.
	''' </summary>
	Public Function GetDemoExpiryDate(ByRef DemoStartDate As String) As Boolean
		Dim Succeeded As Boolean = False

		Dim br As BinaryReader = Nothing
		Try
			Dim KeyPath As String = Environment.SystemDirectory & "\" & cLicenseLockFile
			If Not File.Exists(KeyPath) Then
				Exit Try
			End If
			' Read the DEMO start date
			br = New BinaryReader(File.OpenRead(KeyPath))
			' The argument is overwritten only after a successful read.
			DemoStartDate = br.ReadString
			Succeeded = True
		Catch ex As Exception
		Finally
			If br IsNot Nothing Then
				br.Close()
			End If
		End Try
		Return Succeeded
	End Function

#End Region

#Region "Trace Level Changes"

	''' <summary>
	''' Matches the trace listener to the level asked for. It adds a log-file listener when none
	''' exists and the level is not Off, removes it for Off, and otherwise changes its level. Errors
	''' are only traced.
	''' </summary>
	Public Sub TraceLevelChange(ByVal RequiredTraceLevel As TraceLevel)
		Try

			Dim i As Integer
			Dim index As Integer = -1
			' Listeners are found by the fixed name cTraceListenerName, so only the listener this
			' method added is ever changed.
			For i = 0 To Trace.Listeners.Count - 1
				If (Trace.Listeners(i).Name = cTraceListenerName) Then
					index = i
					Exit For
				End If
			Next

			' A listener is added only when its log file opens. If opening fails, tracing stays
			' off with no error shown.
			If index = -1 Then
				If RequiredTraceLevel <> TraceLevel.Off Then
					Dim LogMsgListener As New LogMsgTraceListener
					LogMsgListener.Name = cTraceListenerName
					LogMsgListener.TraceLevel = RequiredTraceLevel
					If LogMsgListener.OpenLogFile(UserSettings.TraceFile) Then
						Trace.Listeners.Add(LogMsgListener)
						Trace.WriteLine("Utils.TraceLevelChange Starting, trace level " & CInt(RequiredTraceLevel))
						Trace.WriteLine("Utils.TraceLevelChange Version " & Application.ProductVersion)
					End If
				End If
			Else
				' The stop message is written before the listener is removed, so it still reaches
				' the log file.
				If RequiredTraceLevel = TraceLevel.Off Then
					Trace.WriteLine("Utils.TraceLevelChange Stopping tracing")
					Trace.Listeners.RemoveAt(index)

				Else
					' Assumes the named listener is the custom type this method added. The cast
					' fails and is traced if another listener uses the same name.
					Dim LogMsgListener As LogMsgTraceListener = CType(Trace.Listeners(index), LogMsgTraceListener)
					LogMsgListener.TraceLevel = RequiredTraceLevel
					Trace.WriteLine("Utils.TraceLevelChange New trace level " & CInt(RequiredTraceLevel))
				End If
			End If

		Catch ex As Exception
			Trace.WriteLine("Utils.TraceLevelChange Err " & ex.Message)
		End Try

	End Sub

	''' <summary>
	''' Name this module gives its log listener, so that it can be found again in Trace.Listeners.
	''' </summary>
	Private Const cTraceListenerName As String = "galnoFenTrace"

#End Region

#Region "Change column names of datagrid"

	''' <summary>
	''' Sets grid column captions from the display-name map, matching the SELECT list by position.
	''' It returns False when the statement is not a SELECT, has no " from ", or lists a different
	''' number of fields than the band has columns. Map rows hold the lower-case field text in
	''' column 0 and the caption in column 1.
	''' </summary>
	Public Function ChangeColumnNames_Grid( _
		ByRef sql As String, _
		ByRef dtMap As DataTable, _
		ByRef band As Infragistics.Win.UltraWinGrid.UltraGridBand) As Boolean

		Trace.WriteLine("Utils.ChangeColumnNames_Grid")

		Try
			If sql Is Nothing Then Exit Try

			' Lower-cased with CRLFs turned into spaces, only for finding the keywords. The field
			' text itself is taken from the original sql.
			Dim FieldsOnlyStr As String = sql.TrimEnd.ToLower.Replace(ControlChars.CrLf, " ")
			If Not FieldsOnlyStr.StartsWith("select ") Then
				Trace.WriteLine("ChangeColumnNames_Grid Not SELECT")
				Return False
			End If

			' Remove first part of SelectStmt without losing original status of string
			Dim StartFrom As Integer = FieldsOnlyStr.IndexOf(" from ")
			If StartFrom < 0 Then
				Trace.WriteLine("ChangeColumnNames_Grid Can't find FROM")
				Return False
			Else
				' Keeps only the text before " from ". The 7 characters of "select " are dropped
				' next.
				FieldsOnlyStr = sql.Substring(0, StartFrom)
			End If

			' Get fields that make up the view
			FieldsOnlyStr = FieldsOnlyStr.Substring(7)
			' A plain comma split, so a field that itself contains a comma, such as a function
			' call, makes the count differ from the band and the method returns False.
			Dim Fields() As String = FieldsOnlyStr.Split(","c)

			' Check number of fields in sql is the same as displayed in view
			If band.Columns.Count <> Fields.Length Then
				' A count mismatch leaves every caption as it was.
				Trace.WriteLine("ChangeColumnNames_Grid Num Columns not equal Num SQL Fields ??")
				Return False
			End If

			Dim Index As Integer
			Dim DRs() As DataRow
			For Index = 0 To Fields.Length - 1
				Fields(Index) = Fields(Index).Trim.ToLower
				' Each field is trimmed and lower-cased, so "Asset.[AssetID]" looks up
				' "asset.[assetid]". A field with no map row keeps its caption.
				DRs = dtMap.Select("TableColumn = '" & Fields(Index) & "'")
				If DRs.Length > 0 Then
					band.Columns(Index).Header.Caption = CStr(DRs(0)(1))
				End If
			Next

			Return True

		Catch ex As Exception

			LogError("ChangeColumnNames_Grid", ex)

		End Try

	End Function

	''' <summary>
	''' Looks up the display name for one column using the key "Table.[Column]", for example
	''' "Asset.[AssetID]". It returns ColumnName unchanged when no map row matches.
	''' </summary>
	Public Function GetRedefinedColumnName(ByRef dtMap As DataTable, ByVal TableName As String, ByVal ColumnName As String) As String
		Dim Result As String = ColumnName
		Try
			Dim DRs() As DataRow
			' The key is inserted without escaping, so a quote in either name breaks the Select
			' filter; the error is then logged and ColumnName returned.
			DRs = dtMap.Select("TableColumn = '" & TableName & ".[" & ColumnName & "]'")
			If DRs.Length > 0 Then
				Result = CStr(DRs(0)(1))
			End If
		Catch ex As Exception
			LogError("GetRedefinedColumnName", ex)
		End Try
		Return Result
	End Function

#End Region

#Region "Change column names"

	''' <summary>
	''' Works like ChangeColumnNames_Grid, but renames the DataTable's own columns. GenerateReport
	''' relies on this before the column names become XML element names.
	''' </summary>
	Public Function ChangeColumnNames_Table( _
		ByRef sql As String, _
		ByRef dtMap As DataTable, _
		ByRef dtToChange As DataTable) As Boolean

		Trace.WriteLine("Utils.ChangeColumnNames_Table")

		Try
			Dim FieldsOnlyStr As String = sql.TrimEnd.ToLower.Replace(ControlChars.CrLf, " ")
			If Not FieldsOnlyStr.StartsWith("select ") Then
				Trace.WriteLine("ChangeColumnNames_Table Not SELECT")
				Return False
			End If

			' Remove first part of SelectStmt without losing original status of string
			Dim StartFrom As Integer = FieldsOnlyStr.IndexOf(" from ")
			If StartFrom < 0 Then
				Trace.WriteLine("ChangeColumnNames_Table Can't find FROM")
				Return False
			Else
				FieldsOnlyStr = sql.Substring(0, StartFrom)
			End If

			' Get fields that make up the view
			FieldsOnlyStr = FieldsOnlyStr.Substring(7)
			Dim Fields() As String = FieldsOnlyStr.Split(","c)

			Dim Index As Integer
			Dim DRs() As DataRow
			' Position matching only works when the SELECT list and the result have the same
			' number of columns. Otherwise the names stay as returned.
			If dtToChange.Columns.Count <> Fields.Length Then
				Trace.WriteLine("ChangeColumnNames_Table Num Columns not equal Num SQL Fields ??")
				Return False
			End If

			For Index = 0 To Fields.Length - 1
				Fields(Index) = Fields(Index).Trim.ToLower
				' Quotes are removed from the field text so that it cannot break the Select filter
				' string.
				DRs = dtMap.Select("TableColumn = '" & Fields(Index).Replace("'", "") & "'")
				If DRs.Length > 0 Then
					dtToChange.Columns(Index).ColumnName = CStr(DRs(0)(1))
				End If
			Next

			' Renaming is a schema change, not row edits. AcceptChanges only marks the row state
			' as unchanged.
			dtToChange.AcceptChanges()

			Return True

		Catch ex As Exception

			LogError("ChangeColumnNames_Table", ex)

		End Try

	End Function

#End Region

#Region "CreateCardView"

	''' <summary>
	''' Turns a one-row result into a two-column "name, value" table for card display, with a row
	''' for each column except AID, RowID and SAID. CardViewRealNames is refilled with the original
	''' column names, one per output row, in the same order. It returns Nothing for a missing input,
	''' any row count other than one, or SQL that cannot be parsed.
	''' </summary>
	Public Function CreateCardView( _
		ByRef sql As String, _
		ByRef dtToConvert As DataTable, _
		ByRef dtMap As DataTable, _
		ByRef CardViewRealNames As ArrayList) As DataTable

		Dim dt As DataTable = Nothing
		Try
			Trace.WriteLine("Utils.CreateCardView")
			' The list is replaced before any check, so callers get an empty list even when
			' Nothing is returned.
			CardViewRealNames = New ArrayList

			If dtToConvert Is Nothing Then
				Trace.WriteLine("Utils.CreateCardView No data to convert")
				Exit Try
			End If

			' Zero rows and more than one row are both rejected. A card shows exactly one record.
			If dtToConvert.Rows.Count <> 1 Then
				Trace.WriteLine("Utils.CreateCardView Must be only one row !!")
				Exit Try
			End If

			' Convert sql to just have the field names
			Dim FieldsOnlyStr As String = sql.TrimEnd.ToLower.Replace(ControlChars.CrLf, " ")

			' check if we are using model sql (cut out the bit before ##sql# prefix marker
			Dim Marker As Integer = FieldsOnlyStr.IndexOf("##sql#")
			' For model SQL, everything up to and including "##sql#" (6 characters) is dropped, so
			' only the SELECT that follows is parsed.
			If Marker >= 0 Then
				FieldsOnlyStr = FieldsOnlyStr.Remove(0, Marker + 6).Trim
			End If

			If Not FieldsOnlyStr.StartsWith("select ") Then
				Trace.WriteLine("Utils.CreateCardView Not SELECT")
				Exit Try
			End If

			' Remove first part of SelectStmt without losing original status of string
			Dim StartFrom As Integer = FieldsOnlyStr.IndexOf(" from ")
			If StartFrom < 0 Then
				Trace.WriteLine("Utils.CreateCardView Can't find FROM")
				Exit Try
			Else
				FieldsOnlyStr = FieldsOnlyStr.Substring(0, StartFrom)
			End If

			' Get fields that make up the view
			FieldsOnlyStr = FieldsOnlyStr.Substring(7)
			Dim Fields() As String = FieldsOnlyStr.Split(","c)

			Dim dtRet As New DataTable
			Dim dr As DataRow = dtToConvert.Rows(0)

			Dim RenameColumn As Boolean = False
			Dim Index As Integer

			' Print fields for debug only
			For Index = 0 To dtToConvert.Columns.Count - 1
				Trace.WriteLine("Utils.CreateCardView [" & CStr(Index) & "] '" & dtToConvert.Columns(Index).ColumnName & "'")
			Next

			' Map-based names are used only when the SELECT list lines up one-to-one with the
			' result columns. Otherwise the raw column names are shown.
			If Fields.Length = dtToConvert.Columns.Count Then
				RenameColumn = True
				Trace.WriteLine("Utils.CreateCardView Rename Columns")
			Else
				Trace.WriteLine("Utils.CreateCardView Column and SQL count not same, Can't rename columns !")
			End If

			' The two columns are named one space and two spaces, so that they are distinct but
			' show as blank headers.
			dtRet.Columns.Add(" ", System.Type.GetType("System.String"))
			dtRet.Columns.Add("  ", System.Type.GetType("System.String"))

			Dim DRs() As DataRow
			Dim CardRow As DataRow
			For Index = 0 To dtToConvert.Columns.Count - 1
				Dim FieldName As String = dtToConvert.Columns(Index).ColumnName

				' Skipped columns still move Index forward, so Fields(Index) stays aligned with
				' the result columns.
				If Not ((FieldName.ToLower = "aid") Or (FieldName.ToLower = "rowid") Or (FieldName.ToLower = "said")) Then
					CardRow = dtRet.NewRow
					If RenameColumn Then
						Fields(Index) = Fields(Index).Trim.ToLower
						DRs = dtMap.Select("TableColumn = '" & Fields(Index) & "'")
						If DRs.Length = 1 Then
							CardRow(0) = CStr(DRs(0)(1))
						Else
							CardRow(0) = dtToConvert.Columns(Index).ColumnName
						End If
					Else
						CardRow(0) = dtToConvert.Columns(Index).ColumnName
					End If
					' Kept in step with the rows added to dtRet, so row n of the card matches
					' entry n here.
					CardViewRealNames.Add(FieldName)
					CardRow(1) = dr(Index)
					dtRet.Rows.Add(CardRow)
				End If
			Next

			dt = dtRet

		Catch ex As Exception

			LogError("Utils.CreateCardView", ex)

		End Try

		Return dt

	End Function

#End Region

#Region "Create report"

	Public Function CreateReport( _
		ByRef ass As Reflection.Assembly, _
		ByRef ReportBase As String, _
		ByRef db As DBAccess, _
		ByVal Report As String, _
		ByVal HTMLFile As String, _
		ByRef Args As ArrayList, _
		ByRef ValidReport As Boolean, _
		ByRef dtMap As DataTable, _
		ByVal ShowSingleRowVertical As Boolean, _
		ByRef CurrentReport As String, _
		ByRef CurrentDS As DataSet, _
		ByRef dtQueries As DataTable, _
		ByRef dtOperations As DataTable) As Boolean

		Try
			' Set before any other step, so a failed call always reports not valid and not
			' created, and gets an empty dataset.
			CreateReport = False
			ValidReport = False
			If CurrentReport IsNot Nothing Then
				CurrentReport = ""
			End If
			CurrentDS = New DataSet

			Dim XMLStream As MemoryStream = Nothing
			Dim XSLStream As MemoryStream = Nothing
			Dim sr As StreamReader
			If ass IsNot Nothing Then
				' Built in report(s) - Load from resource
				Select Case Report
					' Only these names are served from embedded resources. The resource name is
					' "AuditConsole.<Report>.txt".
					Case "ComputerRecords", "Win32ComputerRecords", "MacComputerRecords", "LinuxComputerRecords", _
						"SoftwareFileMatch", "SoftwareRegistry", "LinuxAssetSummary", "MacAssetSummary"
						' Any other name with an assembly given fails before parsing.
						Dim ManifestStream As Stream = ass.GetManifestResourceStream("AuditConsole." & Report & ".txt")
						If ManifestStream Is Nothing Then
							Trace.WriteLine("Utils.CreateHTMLReport Failed to load built in report '" & Report & "'")
							Exit Try
						End If
						sr = New StreamReader(ManifestStream)

					Case Else
						Trace.WriteLine("Utils.CreateHTMLReport Unknown report '" & Report & "'")
						Exit Try

				End Select
			Else
				' Console produced report - report is contained in the Report string
				Try
					' With no assembly, Report holds the script text itself, read back unchanged.
					sr = New StreamReader(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(Report)), System.Text.Encoding.UTF8)
				Catch ex As Exception
					Trace.WriteLine("Utils.CreateHTMLReport Err " & ex.Message)
					Throw
				End Try
			End If

			' Load the report
			If Not LoadReport(sr, dtQueries, dtOperations, CurrentReport) Then
				Trace.WriteLine("Utils.CreateHTMLReport Report failed to load")
				Exit Try
			End If

			' Set once the script parses, so the caller can tell a bad script apart from a failure
			' while running it.
			ValidReport = True

			' Create XML and XSL file in memory
			If HTMLFile IsNot Nothing Then
				' A null HTMLFile means no streams are created, so GenerateReport fills CurrentDS
				' and returns without building XML or XSL.
				XMLStream = New MemoryStream()
				XSLStream = New MemoryStream()
			End If

			' Create XML report and transform XSL. Format XSL so it can be viewed as html later
			If Not GenerateReport(db, dtQueries, dtOperations, XMLStream, XSLStream, Args, dtMap, ShowSingleRowVertical, CurrentDS) Then
				' On failure ValidReport stays True but the function returns False.
				Trace.WriteLine("Utils.CreateHTMLReport Failed to generate report !")
				Exit Try
			End If

			' Set before any other step, so a failed call always reports not valid and not
			' created, and gets an empty dataset.
			If Not XMLStream Is Nothing Then XMLStream.Seek(0, SeekOrigin.Begin)
			If Not XSLStream Is Nothing Then XSLStream.Seek(0, SeekOrigin.Begin)

			If HTMLFile Is Nothing Then
				Trace.WriteLine("Utils.CreateHTMLReport No transform required")
			Else
				' Tranform the XML into HTML using the .XSL style sheet
				Dim XMLTransform As New TransformXML(ReportBase, XMLStream, XSLStream, HTMLFile)
				' TransformXML gets ReportBase plus both in-memory streams, and writes the HTML to
				' HTMLFile.
				XMLTransform.Transform()
			End If

			CreateReport = True

		Catch ex As Exception
			LogError("Utils.CreateHTMLReport", ex)
		End Try

	End Function

#End Region

#Region "Perform operations"
	''' <summary>
	''' Applies the script's per-column operations to every cell of one query's result, then sorts
	''' the rows on every column marked "sort". dt is ByRef because sorting replaces it with a new
	''' table, and the caller then uses that new table.
	''' </summary>
	Private Sub DoOperations(ByVal queryNum As Integer, ByRef dt As DataTable, ByRef dtOperations As DataTable)
		'------------------------------------------------------------------
		'  Check if we have to remove SUM duplicates
		'------------------------------------------------------------------
		Try

			Dim ColNamesThatAreSum As New Hashtable
			Dim Row As DataRow
			Dim Col As DataColumn
			Dim ColNum As Integer
			' Each cell is checked against the operation rows for this query number and column
			' name, so the operations follow the column names set by ChangeColumnNames_Table.
			For Each Row In dt.Rows
				ColNum = 0
				For Each Col In dt.Columns
					' Process this column for this row 
					Dim Value As String = ""
					Dim Operation As String
					Dim NewValue As String = ""

					If Row.IsNull(ColNum) Then
						Value = ""
					Else
						Value = CStr(Row(ColNum))
					End If

					' Check for operations for this column
					Dim DRs() As DataRow = dtOperations.Select("QueryNum='" & queryNum & "' AND ColumnName='" & Col.ColumnName & "'")
					Dim DR As DataRow
					' Several operations on the same column each start from the original cell
					' value. The last one that changes the value wins.
					For Each DR In DRs

						NewValue = Value
						If DR.IsNull("Operation") Then
							Operation = ""
						Else
							Operation = CStr(DR("Operation")).ToLower
						End If

						Try
							Select Case Operation

								' Arg1 is the zero-based start and Arg2 the length, for example
								' start 0 and count 4 on "Intel Core" gives "Inte".
								Case "substr"
									Dim Start As Integer = CInt(DR("Arg1"))
									Dim Count As Integer = CInt(DR("Arg2"))
									NewValue = Value.Substring(Start, Count)

								' Rounds up and adds Arg1 as a suffix, for example "12.3" with "
								' MB" gives "13 MB". A value that is not numeric throws and is
								' traced.
								Case "round"
									Dim Remainder As String
									If DR.IsNull("Arg1") Then
										Remainder = ""
									Else
										Remainder = CStr(DR("Arg1"))
									End If
									' Ceiling rounds negative values towards zero, for example
									' -2.7 gives -2.
									NewValue = CStr(System.Math.Ceiling(Double.Parse(Value))) & Remainder

								Case "endecrypt"
									NewValue = EnDeCrypt(Value)

								' Sort operations only record the column. The sort itself runs
								' once, after every cell has been processed.
								Case "sort"
									Dim ColName As String = CStr(DR("ColumnName"))
									If Not ColNamesThatAreSum.ContainsKey(ColName) Then
										ColNamesThatAreSum.Add(ColName, ColName)
									End If

								Case Else
									Trace.WriteLine("Utils.DoOperations UnKnown operation '" & Operation & "'")
							End Select
						Catch ex As Exception
							Trace.WriteLine("Utils.DoOperations Err '" & dt.TableName & "', '" & Col.ColumnName & "', '" & Operation & "'")
							Trace.WriteLine("Utils.DoOperations Err " & ex.Message)
						End Try

						' Update changed vakue
						If Value <> NewValue Then
							Try
								' Writing to a typed column can throw on data that does not fit,
								' and that cell keeps its old value.
								Row(ColNum) = NewValue
							Catch ex As Exception
								' Bad data - eg invalid date and time
							End Try
						End If

					Next

					ColNum = ColNum + 1
				Next
			Next

			' Accepted before sorting, so the clone built below starts from rows in the unchanged
			' state.
			dt.AcceptChanges()

			' Sort on the sort fields
			If ColNamesThatAreSum.Count > 0 Then
				Dim ColNames As String = ""
				Dim Key As String = ""
				For Each Key In ColNamesThatAreSum.Keys
					If ColNames.Length = 0 Then
						ColNames = Key
					Else
						ColNames &= "," & Key
					End If
				Next

				' ColNames becomes a list such as "Name,Version" and sorts ascending on those
				' columns, in the order the Hashtable returns the keys.
				Dim dv As New DataView(dt, Nothing, ColNames, DataViewRowState.CurrentRows)
				' The clone copies the schema and TableName, so the sorted table keeps its
				' "Query<n>" name for the XML and XSL.
				Dim ndt As DataTable = dt.Clone
				Dim drv As DataRowView
				For Each drv In dv
					Row = ndt.NewRow
					For ColNum = 0 To ndt.Columns.Count - 1
						Row(ColNum) = drv(ColNum)
					Next
					ndt.Rows.Add(Row)
				Next
				' Only the local ByRef variable is redirected. A table already added elsewhere
				' would not see the new order.
				dt = ndt
				dt.AcceptChanges()
			End If

		Catch ex As Exception
			LogError("Utils.DoOperations", ex)
		End Try
	End Sub
#End Region

	''' <summary>
	''' For each query in dtQueries: replaces ##ARGn# placeholders, runs the SQL, decides vertical
	''' or horizontal layout, renames and trims columns, and applies operations. It adds the result
	''' to CurrentDS and a copy to the report dataset. When streams are given, it then writes an XSL
	''' sheet and matching XML in which every row becomes an element named after its table.
	''' </summary>
	Private Function GenerateReport(ByRef db As DBAccess, _
					ByRef dtQueries As DataTable, _
					ByRef dtOperations As DataTable, _
					ByRef XMLStream As MemoryStream, _
					ByRef XSLStream As MemoryStream, _
					ByRef Args As ArrayList, _
					ByRef dtMap As DataTable, _
					ByVal ShowSingleRowVertical As Boolean, _
					ByRef CurrentDS As DataSet) As Boolean
		Try
			GenerateReport = False

			Dim Col As DataColumn
			' The dataset name becomes the XML root element.
			Dim ds As DataSet = New DataSet("galnoFen")
			Dim dt As DataTable
			Dim Row As DataRow
			Dim Part As String
			Dim SQL As String
			Dim Index As Integer
			Dim TableTitle As New ArrayList
			Dim TheVertical As VerticalOperation
			Dim TableVertical As New ArrayList
			Dim HeadingList As New ArrayList
			Dim NegativeRedList As New ArrayList
			Dim OneTableList As New ArrayList

			' Get SQL and process queries in report
			Dim QueryIndex As Integer = 0
			' QueryIndex counts every query row, including ones with empty SQL, so it matches the
			' QueryNum that LoadReport gave each operation.
			For Each Row In dtQueries.Rows

				SQL = CStr(Row("SQL"))

				' do we have one
				If Not (SQL Is Nothing) AndAlso (SQL.Length > 0) Then

					' These parallel lists get entries only for queries that run, so index n in
					' each list belongs to the nth table in ds.
					TableTitle.Add(CStr(Row("Title")))
					HeadingList.Add(CBool(Row("Heading")))
					NegativeRedList.Add(CBool(Row("NegativeRed")))
					OneTableList.Add(CBool(Row("OneTable")))
					Index = 1
					' Placeholders are numbered from 1, for example with Args = {"42","PC01"},
					' "##ARG1#" becomes 42 and "##ARG2#" becomes PC01.
					If Not (Args Is Nothing) AndAlso (Args.Count > 0) Then
						For Each Part In Args
							SQL = SQL.Replace("##ARG" & CStr(Index) & "#", Part)
							Index = Index + 1
						Next
					End If

					' Execute the SQL
					dt = New DataTable("Query" & QueryIndex)
					' Each query's table is named "Query<n>". That name is used later as the XML
					' element and as the xsl:for-each path.
					db.FillDataTable(SQL, dt)

					' The Vertical value LoadReport stored is cast back to the enum.
					TheVertical = CType(Row("Vertical"), VerticalOperation)

					' Insert blank row if no rows returned
					If dt.Rows.Count < 2 AndAlso ShowSingleRowVertical Then
						' With ShowSingleRowVertical on, results of zero or one row are shown
						' vertically unless the script asked for horizontal.
						If TheVertical = VerticalOperation.HorizontalRequired Then
							TableVertical.Add(False)
						Else
							' Vertical display is default if just one row and no setting
							TableVertical.Add(True)
						End If
						' An empty result gets one blank row, so that the card still shows every
						' field name with "-" values.
						If dt.Rows.Count = 0 Then
							Dim dr As DataRow = dt.NewRow
							dt.Rows.Add(dr)
						End If
					Else
						' For larger results, or when ShowSingleRowVertical is off, only an
						' explicit VERTICAL true gives the vertical layout.
						Dim Vertical As Boolean = False
						Select Case TheVertical
							Case VerticalOperation.HorizontalRequired

							Case VerticalOperation.VerticalRequired
								Vertical = True
							Case VerticalOperation.NotSet
						End Select
						' An empty vertical table also gets a blank row, so that its field list
						' still appears.
						If Vertical AndAlso dt.Rows.Count = 0 Then
							Dim dr As DataRow = dt.NewRow
							dt.Rows.Add(dr)
						End If
						TableVertical.Add(Vertical)
					End If
					dt.AcceptChanges()

					' Change column names so that headings are 'things' we happy with
					ChangeColumnNames_Table(SQL, dtMap, dt)
					' Runs after the rename, so the internal key columns are found by their plain
					' names. The XML and XSL never include them.
					RemoveInternalFields(dt)

					' Do column operations
					' do operations and remove duplicate Sum rows
					' only applicable to MOST and software report.
					DoOperations(QueryIndex, dt, dtOperations)

					' Add it to the Console in memory report dataset
					CurrentDS.Tables.Add(dt)
					' Make a copy of the table data and add it to the reports dataset
					ds.Tables.Add(dt.Copy)
				Else
					Trace.WriteLine("Utils.GenerateReport No SQL command")
				End If
				' Advanced for every query row, whether it ran or not.
				QueryIndex += 1
			Next

			' Check if we need to produce a html file
			If XSLStream Is Nothing Then
				' Without an XSL stream only the datasets are filled. CreateReport passes no
				' streams when no HTML file was requested.
				Trace.WriteLine("Utils.GenerateReport No transform required!")
				Return True
			End If


			' Generate style sheet (xsl)
			Dim SS As New StreamWriter(XSLStream)
			' The stylesheet is written line by line into the memory stream. Table and column
			' names appear without escaping, so they must be valid XML names.
			SS.WriteLine("<?xml version=""1.0"" encoding=""iso-8859-1""?>")
			SS.WriteLine("<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"">")
			SS.WriteLine("  <xsl:template match="" / "">")

			' When the first query sets ONETABLE, one outer HTML table holds every query's rows.
			' Each later query without ONETABLE still opens its own table inside it.
			If CBool(OneTableList(0)) Then
				SS.WriteLine("    <table cellspacing=""1"" cellpadding=""3"" width=""100%"" border=""1"" bordercolor=""#cccccc"">")
			End If
			Dim TableName As String
			Index = 0
			For Each dt In ds.Tables
				' A query without ONETABLE gets its own HTML table, opened here and closed after
				' its rows.
				If Not CBool(OneTableList(Index)) Then
					SS.WriteLine("    <table cellspacing=""1"" cellpadding=""3"" width=""100%"" border=""1"" bordercolor=""#cccccc"">")
				End If

				Trace.WriteLine("Utils.GenerateReport Table '" & dt.TableName & "'")
				TableName = dt.TableName

				' Check TableVertical.Item(Index) if true then create list - do not display data horizontally
				If CBool(TableVertical.Item(Index)) Then
					' Show Query Title
					Dim Title As String = CStr(TableTitle(Index))
					If Title.Length > 0 Then
						SS.WriteLine("      <tr bgcolor=""#E1E1E1"">")
						SS.WriteLine("        <td valign=""top"" colspan=""2"" bordercolor=""#cccccc"" class=""boldorange"">" & MyEncode(Title) & "</td>")
						SS.WriteLine("      </tr>")
					End If
					' Vertical layout: for each record, one HTML row per column, with the name on
					' the left and the value on the right.
					SS.WriteLine("      <xsl:for-each select=""//" & TableName & """>")

					Dim ElemNum As Integer = 1
					For Each Col In dt.Columns
						SS.WriteLine("      <tr>")
						SS.WriteLine("         <td valign=""top"" bordercolor=""#cccccc"" width=""50%"" class=""boldgrey"">" & Col.ColumnName & "</td>")
						' Columns are selected by name with spaces changed to underscores, the
						' same change the XML writer makes below, so "Asset ID" is read from
						' element "Asset_ID".
						SS.WriteLine("         <xsl:variable name=""FieldData" & ElemNum & """ select=""" & Col.ColumnName.Replace(" ", "_") & """/>")
						SS.WriteLine("         <xsl:choose>")
						' An empty value is shown as "-" instead of an empty cell.
						SS.WriteLine("           <xsl:when test=""string-length($FieldData" & ElemNum & ")=0"">")
						SS.WriteLine("             <td valign=""top"" bordercolor=""#cccccc"" >-</td>")
						SS.WriteLine("           </xsl:when>")

						' With NEGATIVERED set, a value below zero gets the negativevalue class.
						' The test comes after the empty check, so blanks are never shown as
						' negative.
						If CBool(NegativeRedList.Item(Index)) Then
							SS.WriteLine("            <xsl:when test=""($FieldData" & ElemNum & ")&lt;0"">")
							SS.WriteLine("              <td valign=""top"" bordercolor=""#cccccc"" class=""negativevalue""><xsl:value-of select=""$FieldData" & ElemNum & """/></td>")
							SS.WriteLine("            </xsl:when>")
						End If

						SS.WriteLine("           <xsl:otherwise>")
						SS.WriteLine("             <td valign=""top"" bordercolor=""#cccccc"" ><xsl:value-of select=""$FieldData" & ElemNum & """/></td>")
						SS.WriteLine("           </xsl:otherwise>")

						SS.WriteLine("         </xsl:choose>")
						SS.WriteLine("      </tr>")

						ElemNum = ElemNum + 1
					Next

					SS.WriteLine("      </xsl:for-each>")

				Else
					' Show Query Title
					Dim Title As String = CStr(TableTitle(Index))
					If Title.Length > 0 Then
						SS.WriteLine("      <tr bgcolor=""#E1E1E1"">")
						SS.WriteLine("        <td valign=""top"" colspan=""" & dt.Columns.Count & """ bordercolor=""#cccccc"" class=""boldorange"">" & MyEncode(Title) & "</td>")
						SS.WriteLine("      </tr>")
					End If
					' Check HeadingList.Item(Index) if true display heading "if present"
					If CBool(HeadingList.Item(Index)) Then
						' The header row is written only when HEADING was left on. A HEADING false
						' gives rows of data with no column names.
						SS.WriteLine("      <tr>")
						For Each Col In dt.Columns
							SS.WriteLine("        <td valign=""top"" bordercolor=""#cccccc"" class=""boldgrey"">" & Col.ColumnName & "</td>")
						Next
						SS.WriteLine("      </tr>")
					End If
					SS.WriteLine("      <xsl:for-each select=""//" & TableName & """>")
					SS.WriteLine("        <tr>")

					Dim ElemNum As Integer = 1
					For Each Col In dt.Columns
						SS.WriteLine(ControlChars.Tab & "  <xsl:variable name=""FieldData" & ElemNum & """ select=""" & Col.ColumnName.Replace(" ", "_") & """/>")
						SS.WriteLine("          <xsl:choose>")
						SS.WriteLine("            <xsl:when test=""string-length($FieldData" & ElemNum & ")=0"">")
						SS.WriteLine("              <td valign=""top"" bordercolor=""#cccccc"" >-</td>")
						SS.WriteLine("            </xsl:when>")

						If CBool(NegativeRedList.Item(Index)) Then
							SS.WriteLine("            <xsl:when test=""($FieldData" & ElemNum & ")&lt;0"">")
							SS.WriteLine("              <td valign=""top"" bordercolor=""#cccccc"" class=""negativevalue""><xsl:value-of select=""$FieldData" & ElemNum & """/></td>")
							SS.WriteLine("            </xsl:when>")
						End If

						SS.WriteLine("            <xsl:otherwise>")
						SS.WriteLine("              <td valign=""top"" bordercolor=""#cccccc"" ><xsl:value-of select=""$FieldData" & ElemNum & """/></td>")
						SS.WriteLine("            </xsl:otherwise>")
						SS.WriteLine("          </xsl:choose>")
						SS.WriteLine("")

						ElemNum = ElemNum + 1
					Next

					SS.WriteLine("        </tr>")
					SS.WriteLine("      </xsl:for-each>")
				End If

				' Closes the table opened for this query. A shared outer table is closed only
				' after the loop.
				If Not CBool(OneTableList(Index)) Then
					SS.WriteLine("    </table>")
				End If
				Index = Index + 1
			Next

			' Closes the outer table opened before the loop when the first query set ONETABLE.
			If CBool(OneTableList(0)) Then
				SS.WriteLine("    </table>")
			End If

			SS.WriteLine("  </xsl:template>")
			SS.WriteLine("</xsl:stylesheet>")
			SS.Flush()
			Trace.WriteLine("Utils.GenerateReport XSL size " & SS.BaseStream.Length)

			' Produce XML from report
			' The only way I can seem to print an ampsend in a xml value is by changing
			' all ampercators to &amp; !
			Dim SW As New StreamWriter(XMLStream)
			' The XML mirrors the stylesheet's paths: root, then one element per row named after
			' its table, with one child element per column.
			SW.WriteLine("<?xml version=""1.0"" standalone=""yes"" ?>")
			SW.WriteLine("<" & ds.DataSetName & ">")
			Index = 0
			For Each dt In ds.Tables
				For Each Row In dt.Rows
					SW.WriteLine("<" & dt.TableName & ">")
					Dim CI As Integer = 0
					Dim v As String
					For Each Col In dt.Columns
						If Row.IsNull(CI) Then
							v = ""
						Else
							v = CStr(Row(CI))
						End If
						' Nulls are written as empty elements, which the stylesheet shows as "-".
						' Values go through MyEncode so markup characters cannot break the
						' document.
						SW.WriteLine("  <" & Col.ColumnName.Replace(" ", "_") & ">" & MyEncode(v) & "</" & Col.ColumnName.Replace(" ", "_") & ">")
						CI = CI + 1
					Next
					SW.WriteLine("</" & dt.TableName & ">")
				Next
				Index = Index + 1
			Next
			SW.WriteLine("</" & ds.DataSetName & ">")
			' Both writers are flushed but not closed. Closing them would also close the memory
			' streams that CreateReport rewinds and transforms.
			SW.Flush()
			Trace.WriteLine("Utils.GenerateReport XML size " & SW.BaseStream.Length)

			GenerateReport = True

		Catch ex As Exception
			LogError("Utils.GenerateReport", ex)
		End Try


	End Function

	''' <summary>
	''' Escapes text for the XML and XSL output, for example "a&lt;b &amp; 'c'" gives "a&amp;lt;b
	''' &amp;amp; &amp;apos;c&amp;apos;". Non-breaking spaces are also turned into plain spaces.
	''' </summary>
	Private Function MyEncode(ByVal Input As String) As String
		' I have to do this as I'm having problems with a saved htm viewed
		' by ie6 not always displaying a single ampercator. It does if this 
		' change is not in place and its loaded using ie6. If viewed by ie5.5 
		' and the browser is ie6 it does.
		Input = Input.Replace("&", "&amp;")

		' The ampersand step must come first. Done later, it would escape the "&" of the entities
		' produced here a second time.
		Input = Input.Replace(">", "&gt;")
		Input = Input.Replace("<", "&lt;")
		Input = Input.Replace("'", "&apos;")
		Input = Input.Replace("""", "&quot;")

		' Awkard char stops the xml being loaded !!!
		' char(160), is being inserted during convert to xml
		Input = Input.Replace(ChrW(160), " ")

		Return Input
	End Function

#Region "Load Report"
	''' <summary>
	''' Parses a report script. A line starting "##NAME#" opens a command, text after the second "#"
	''' on that line is ignored, and the following lines are its arguments. A command is acted on
	''' when the next "##" line or the end of input is reached. Each SQL command adds a row to
	''' dtQueries, and each OPERATION adds a row for the most recent SQL to dtOperations. "##END#"
	''' stops reading.
	''' </summary>
	Private Function LoadReport(ByRef sr As StreamReader, _
					ByRef dtQueries As DataTable, _
					ByRef dtOperations As DataTable, _
					ByRef CurrentReport As String) As Boolean
		LoadReport = False

		Try
			' Read report and process
			Dim Line As String, Cmd As String
			Dim CurrentCmd As String
			Dim TableTitle As String
			Dim SQL As String
			Dim QueryIndex As Integer
			Dim Args As String
			Dim Operations As ArrayList
			Dim TheVertical As VerticalOperation
			Dim ReverseNegative As Boolean
			Dim VerticalOneTable As Boolean
			Dim Heading As Boolean
			Dim ReportText As String

			' Erase rows as we may not manage to populate them
			dtQueries.Rows.Clear()
			' Both tables are cleared before parsing, so a script that fails part-way leaves only
			' the rows read before the error.
			dtOperations.Rows.Clear()

			' Init fields for first query data
			CurrentCmd = ""
			' -1 until the first SQL is stored, so an OPERATION placed before any SQL is tied to
			' query -1, which never matches a query.
			QueryIndex = -1
			TableTitle = ""
			TheVertical = VerticalOperation.NotSet
			Heading = True 'Display column headings
			ReverseNegative = False
			VerticalOneTable = False
			SQL = ""
			Args = ""
			Operations = New ArrayList
			ReportText = ""
			Dim DbReportDetail As DataRow
			' ReportText keeps every line read, comments included, plus a CRLF for each. On an
			' empty script it becomes the fallback SQL.
			Do
				Line = sr.ReadLine()
				ReportText = ReportText & Line & ControlChars.CrLf
				' A line that is Nothing means end of input, which still completes the pending
				' command before the loop exits.
				If (Line Is Nothing) OrElse (Line.StartsWith("##")) Then
					' New command
					Select Case CurrentCmd

						Case "TITLE"
							TableTitle = Args

						Case "VERTICAL"
							Try
								If CBool(Args) Then
									TheVertical = VerticalOperation.VerticalRequired
								Else
									TheVertical = VerticalOperation.HorizontalRequired
								End If
							Catch ex As Exception
							End Try

						Case "NEGATIVERED"
							Try
								If CBool(Args) Then
									ReverseNegative = True
								Else
									ReverseNegative = False
								End If
							Catch ex As Exception
							End Try

						Case "ONETABLE"
							Try
								If CBool(Args) Then
									VerticalOneTable = True
								Else
									VerticalOneTable = False
								End If
							Catch ex As Exception
							End Try

						Case "HEADING"
							Try
								If CBool(Args) Then
									Heading = True
								Else
									Heading = False
								End If
							Catch ex As Exception
							End Try

						' Only Title and SQL are reset after a query. The VERTICAL, NEGATIVERED,
						' ONETABLE and HEADING flags carry on to later queries until their own
						' command appears again.
						Case "SQL"
							SQL = Args
							Trace.WriteLine("Utils.LoadReport To DB -> '" & TableTitle & "' '" & SQL & "'")
							' Columns are filled by position: Title, SQL, Vertical (its numeric
							' value), Heading, NegativeRed, OneTable. GenerateReport reads them
							' back by name, so the table's schema must follow this order.
							DbReportDetail = dtQueries.NewRow
							DbReportDetail(0) = TableTitle
							DbReportDetail(1) = SQL
							DbReportDetail(2) = CStr(TheVertical)
							DbReportDetail(3) = CStr(Heading)
							DbReportDetail(4) = CStr(ReverseNegative)
							DbReportDetail(5) = CStr(VerticalOneTable)
							dtQueries.Rows.Add(DbReportDetail)
							Args = ""
							TableTitle = ""
							SQL = ""
							QueryIndex = QueryIndex + 1

						' The argument lines are column name, operation, then up to three
						' arguments. For example "Version", "substr", "0", "3" stores QueryNum,
						' "Version", "substr", "0", "3".
						Case "OPERATION"
							Trace.WriteLine("Utils.LoadReport To DB -> Query" & QueryIndex)
							' An operation needs at least a column and an operation name. Shorter
							' blocks are traced and dropped.
							If Operations.Count < 2 Then
								Trace.WriteLine("Utils.LoadReport Not enough Arguments")
							Else
								Dim Row As DataRow
								Try
									' Write operation to table
									Row = dtOperations.NewRow
									Dim ColumnName As String = CStr(Operations(0))
									Dim Operation As String = CStr(Operations(1))
									Trace.WriteLine("Utils.LoadReport ColumnName '" & ColumnName & "' Operation '" & Operation & "'")
									If (ColumnName.Length > 0) AndAlso (Operation.Length > 0) Then
										' Ties the operation to the most recently stored query, so
										' an OPERATION block must follow its SQL.
										Row(0) = QueryIndex
										Row(1) = ColumnName
										Row(2) = Operation

										' Special case for Substr operation - it takes two argumnets
										Select Case Operation

											' Matched exactly, in lower case, here. Any other
											' spelling takes the general branch, which stores as
											' many arguments as were given, up to three.
											Case "substr"
												If Operations.Count < 4 Then
													Throw New System.ApplicationException("substr need two arguments")
												End If
												Row(3) = CStr(Operations(2))
												Row(4) = CStr(Operations(3))

											Case Else
												' Variable number of arguments
												Dim index As Integer
												' Arguments beyond the third are ignored, because
												' only three argument columns exist after the
												' operation column.
												Dim MaxCount As Integer = Operations.Count - 2
												' max of three allowed
												If MaxCount > 3 Then
													MaxCount = 3
												End If
												For index = 1 To MaxCount
													Row(2 + index) = CStr(Operations(1 + index))
												Next

										End Select

										dtOperations.Rows.Add(Row)

									Else
										Trace.WriteLine("Utils.LoadReport Err bad ColumnName / Operations '" & ColumnName & "' '" & Operation & "'")
									End If

								Catch ex As Exception
									Trace.WriteLine("Utils.LoadReport Bad aruments to operation '" & ex.Message & "'")
								End Try
							End If

					End Select
					' The end of input is handled only after the pending command has been
					' completed above.
					If Line Is Nothing Then Exit Do

					Line = Trim(Line)
					' The command name ends at the first "#" after the leading "##". A line such
					' as "##" with no closing "#" is traced and ignored.
					Dim Marker As Integer = Line.IndexOf("#", 2)
					If Marker = -1 Then
						Trace.WriteLine("Utils.LoadReport Invalid Command '" & Line & "'")
					Else
						' Command names are upper-cased, so "##sql#" and "##SQL#" are the same
						' command.
						Cmd = Line.Substring(2, Marker - 2).ToUpper
						Trace.WriteLine("Utils.LoadReport Cmd = '" & Cmd & "'")
						' See if new command to be processed or whether its more data
						Select Case Cmd
							Case "TITLE"
								' Clear TableTitle as its a new multi line command
								TableTitle = ""
								SQL = ""
							Case "SQL"
								SQL = ""
							Case "VERTICAL"
								' Vertical processing - shows 'single' records vertically instead of horizontally
								TheVertical = VerticalOperation.NotSet
							Case "NEGATIVERED"
								' Display negative numbers using a red background
								ReverseNegative = False
							Case "ONETABLE"
								VerticalOneTable = False
							Case "HEADING"
								Heading = True
							Case "OPERATION"
								Operations.Clear()
							' END exits at once, so any command still pending is dropped. A SQL
							' block must be followed by another command before END.
							Case "END"
								' This should be the last command, exit loop
								Exit Do
						End Select
						' Set new Current command
						CurrentCmd = Cmd
						' Arguments start empty for the new command, and any text after the
						' closing "#" on the command line is dropped.
						Args = ""
					End If
				ElseIf (Line.Length = 0) Or (Line.StartsWith("#")) Then
					' Blank lines and comments
				Else
					' Still a multi line command so keep reading
					Select Case CurrentCmd

						' Each operation line is one list item. Every other command joins its
						' lines with single spaces, so a SQL statement may span several lines.
						Case "OPERATION"
							Operations.Add(Line.Trim)

						Case Else
							' Joining with a space keeps words on either side of a line break
							' apart, which matters for SQL keywords.
							If Args.Length > 0 Then
								Args &= " " & Line
							Else
								Args &= Line
							End If

					End Select
				End If
			Loop

			' Check to make sure there is at least one query
			If dtQueries.Rows.Count = 0 Then
				' A script with no ##SQL# command is treated as one bare query: all of the text
				' becomes the SQL, with no title, no headings and no flags.
				DbReportDetail = dtQueries.NewRow
				DbReportDetail(0) = ""
				DbReportDetail(1) = ReportText
				DbReportDetail(2) = CStr(VerticalOperation.NotSet)
				DbReportDetail(3) = CStr(False)
				DbReportDetail(4) = CStr(False)
				DbReportDetail(5) = CStr(False)
				dtQueries.Rows.Add(DbReportDetail)
			End If

			' Successfully got the report - so copy to OUT param 
			If CurrentReport IsNot Nothing Then
				' Assigned only when the caller passed a non-Nothing string. An empty string is
				' enough to receive the text.
				CurrentReport = ReportText
			End If

			LoadReport = True

		Catch ex As Exception
			LogError("Utils.LoadReport", ex)
		Finally
			If sr IsNot Nothing Then
				sr.Close()
				sr = Nothing
			End If
		End Try

	End Function
#End Region

	''' <summary>
	''' Compares the first ctlDBVersion row with the required Major.Minor.Revision, field by field.
	''' A missing table, no rows or an error count as too old, and the warning dialog is shown when
	''' asked for.
	''' </summary>
	Public Function DBVersionEqualOrGreaterThan(ByVal Wnd As Windows.Forms.IWin32Window, _
								ByVal Major As Integer, _
								ByVal Minor As Integer, _
								ByVal Revision As Integer, _
								ByRef dtDBVersion As DataTable, _
								ByVal ShowMessageIfWrong As Boolean) As Boolean
		Dim Ret As Boolean
		Dim DBMajor As Integer
		Dim DBMinor As Integer
		Dim DBRevision As Integer
		Try
			Trace.WriteLine("Utils.DBVersionEqualOrGreaterThan " & Major & "." & Minor & "." & Revision)
			Ret = False
			' Without version data the database is treated as older than required.
			If dtDBVersion Is Nothing OrElse dtDBVersion.Rows.Count = 0 Then
				' No DBVersion to compare against, assume older !!
				Trace.WriteLine("Utils.DBVersionEqualOrGreaterThan No version to compare")
				Exit Try
			End If

			' Check versions
			DBMajor = CInt(dtDBVersion.Rows(0)("Major"))
			DBMinor = CInt(dtDBVersion.Rows(0)("Minor"))
			DBRevision = CInt(dtDBVersion.Rows(0)("Revision"))
			Trace.WriteLine("Utils.DBVersionEqualOrGreaterThan Current Version " & DBMajor & "." & DBMinor & "." & DBRevision)
			' Each field decides the result only while all earlier fields are equal. For example,
			' database 7.0.9 against 7.1.0 fails at the minor step because 0 < 1, and 8.0.0 passes
			' at once.
			If DBMajor < Major Then
				Exit Try
			End If
			If DBMajor = Major Then
				' Oh dear equal to major check minor
				If DBMinor < Minor Then
					Exit Try
				End If
				If DBMinor = Minor Then
					If DBRevision < Revision Then
						Exit Try
					End If
				End If
			End If
			Ret = True
		Catch ex As Exception
			LogError("Utils.DBVersionEqualOrGreaterThan", ex)
		End Try

		' The dialog shows the versions read, which are 0.0.0 when no row was found.
		If ShowMessageIfWrong AndAlso Not Ret Then
			Dim Msg As New frmShowMessage
			Msg.Text = "Database version error"
			Msg.Message = "Current version " & _
					DBMajor & "." & DBMinor & "." & DBRevision & _
					ControlChars.CrLf & "Minimum required version " & _
						Major & "." & Minor & "." & Revision & _
						ControlChars.CrLf & "NOTE: console will produce errors and some features will not work ! " & _
			ControlChars.CrLf & ControlChars.CrLf & "Action: Open correct database version"
			Msg.ShowDialog(Wnd)
		End If

		Return Ret

	End Function


#Region "Convert date time to SQL format"
	''' <summary>
	''' Formats a date with the configured SQL date pattern, wrapped in # for Jet and in quotes for
	''' other databases. If formatting throws, the function returns Nothing.
	''' </summary>
	Function SQLDateFormat(ByVal db As DBAccess, ByVal TheDate As DateTime) As String
		Dim Pattern As String = ""
		Try
			Pattern = TheDate.ToString(UserSettings.SQLDateFormatString)
			' Jet SQL needs date literals between # signs. Other servers take them as quoted
			' strings.
			If db.IsJet Then
				Pattern = "#" & Pattern & "#"
			Else
				Pattern = "'" & Pattern & "'"
			End If
			SQLDateFormat = Pattern
			Trace.WriteLine("Utils.SQLDateFormat ->" & Pattern & "<-")
		Catch ex As Exception
			LogError("Utils.SQLDateFormat", ex)
		End Try
	End Function

#End Region

#Region "Convert data to MACHINE format"

	''' <summary>
	''' Builds the agent's "day Mon year h:m:s" text without zero padding. For example day 7, month
	''' 3, 9:05:02 gives "7 Mar &lt;year&gt; 9:5:2". On error an empty string is returned.
	''' </summary>
	Function DateTimeToAgentFormat(ByVal d As DateTime) As String
		Dim AgentDate As String = ""
		Try
			Dim Months() As String
			Months = New String() {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
			' Month - 1 picks from the zero-based name array, so month 1 maps to "Jan".
			AgentDate = CStr(d.Day) & " " & _
						CStr(Months(d.Month - 1)) & " " & _
						CStr(d.Year) & " " & _
						CStr(d.Hour) & ":" & _
						CStr(d.Minute) & ":" & _
						CStr(d.Second)
			Trace.WriteLine("Utils.DateTimeToAgentFormat '" & AgentDate & "'")
		Catch ex As Exception
			LogError("Utils.DateTimeToAgentFormat", ex)
		End Try
		Return AgentDate
	End Function

	' eg "6 Jan 2005 8:41:51"
	'    123456789012345678901
	Function AgentDateTimeFormatToDate(ByVal AgentDate As String) As String
		' Converts agent date text into the configured SQL date format. Two inputs are accepted:
		' "d Mon yyyy h:m:s" (four space-separated parts) and "d/m/yyyy h:m:s" (two parts). Any
		' other text, or an impossible date, returns an empty string.
		Dim MyDate As String = ""
		Try
			Dim DT() As String = AgentDate.Split(" "c)
			Dim TimeBits() As String
			Dim DateBits() As String
			Dim Day As Integer
			Dim Month As Integer
			Dim Year As Integer
			' Splitting on single spaces means a double space gives an extra empty part, and the
			' text is then rejected as an unknown format.
			If DT.Length <> 4 Then
				' In the slash form, day comes first: "3/4/2025 10:00:00" is read as the 3rd of
				' April.
				If DT.Length = 2 Then
					' Process as SP3 (database import) date format
					TimeBits = DT(1).Split(":"c)
					DateBits = DT(0).Split("/"c)
					If DateBits.Length <> 3 Then
						Trace.WriteLine("Utils.AgentDateTimeFormatToDate Bad date '" & AgentDate & "'")
						Exit Try
					End If
					Day = Integer.Parse(DateBits(0))
					Month = Integer.Parse(DateBits(1))
					Year = Integer.Parse(DateBits(2))
				Else
					' No idea what format this is
					Trace.WriteLine("Utils.AgentDateTimeFormatToDate Bad date '" & AgentDate & "'")
					Exit Try
				End If
			Else
				TimeBits = DT(3).Split(":"c)
				Day = Integer.Parse(DT(0))
				Year = Integer.Parse(DT(2))
				' Find month integer
				Dim Months() As String
				Dim index As Integer
				Months = New String() {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
				' The month name must match exactly, including case, so "jan" leaves Month at 0
				' and the check below rejects the date.
				For Each MonthName As String In Months
					index += 1
					If MonthName = DT(1) Then
						Month = index
						Exit For
					End If
				Next
			End If
			If TimeBits.Length <> 3 Then
				Trace.WriteLine("Utils.AgentDateTimeFormatToDate Bad date '" & AgentDate & "'")
				Exit Try
			End If
			If Month = 0 Then
				Trace.WriteLine("Utils.AgentDateTimeFormatToDate Bad date '" & AgentDate & "'")
				Exit Try
			End If
			' Values out of range, such as 25 hours or the 31st of February, make this throw. The
			' catch then returns an empty string.
			Dim d As New DateTime(Year, Month, Day, Integer.Parse(TimeBits(0)), Integer.Parse(TimeBits(1)), Integer.Parse(TimeBits(2)))
			MyDate = d.ToString(UserSettings.SQLDateFormatString)
		Catch ex As Exception
			Trace.WriteLine("Utils.AgentDateTimeFormatToDate Err with date '" & AgentDate & "'")
		End Try
		Return MyDate
	End Function

#End Region

#Region "Get Row Fields Values"

	' Get fields from row as type specified
	Public Function GetRowInteger( _
			ByVal dr As DataRow, _
			ByVal FieldName As String, _
			Optional ByVal NullDefault As Integer = 0, _
			Optional ByVal ShowError As Boolean = True) As Integer

		' The default is returned for a missing row, a missing column name, a column that is not
		' in the table, a null value, or a value that cannot be converted. ShowError controls only
		' the trace line for an unknown column.
		Dim Ret As Integer = NullDefault
		Try
			If dr Is Nothing OrElse FieldName Is Nothing Then Exit Try
			Dim FieldIndex As Integer = dr.Table.Columns.IndexOf(FieldName)

			' IndexOf returns -1 for an unknown column instead of throwing, so the missing column
			' is reported by name.
			If FieldIndex = -1 Then
				If ShowError Then
					Trace.WriteLine("Utils.GetRowInteger '" & FieldName & "' does not belong to '" & dr.Table.TableName & "'")
				End If
				Exit Try
			End If

			If dr.IsNull(FieldIndex) Then
				Exit Try
			End If
			Ret = CInt(dr(FieldName))
		Catch ex As Exception
			Trace.WriteLine("Utils.GetRowInteger Err '" & FieldName & "' " & ex.Message)
		End Try
		Return Ret
	End Function

	''' <summary>
	''' Reads a date field. A null field, or a value that cannot be converted, returns the current
	''' date and time instead of a fixed sentinel value.
	''' </summary>
	Public Function GetRowDate(ByVal dr As DataRow, ByVal FieldName As String) As Date
		Dim Ret As Date = Now()
		Try
			If dr.IsNull(FieldName) Then
				Exit Try
			End If
			Ret = CDate(dr(FieldName))
		Catch ex As Exception
			Trace.WriteLine("Utils.GetRowDate Err " & ex.Message)
		End Try
		Return Ret
	End Function

	''' <summary>
	''' Reads a text field. Null, an unknown column and conversion errors all return an empty
	''' string.
	''' </summary>
	Public Function GetRowString(ByVal dr As DataRow, ByVal FieldName As String) As String
		Dim Ret As String = ""
		Try
			If dr.IsNull(FieldName) Then
				Exit Try
			End If
			Ret = CStr(dr(FieldName))
		Catch ex As Exception
			Trace.WriteLine("Utils.GetRowString Err " & ex.Message)
		End Try
		Return Ret
	End Function

	''' <summary>
	''' Reads a decimal field. Null, an unknown column and conversion errors all return 0.
	''' </summary>
	Public Function GetRowDecimal(ByVal dr As DataRow, ByVal FieldName As String) As Decimal
		Dim Ret As Decimal = 0
		Try
			If dr.IsNull(FieldName) Then
				Exit Try
			End If
			Ret = CDec(dr(FieldName))
		Catch ex As Exception
			Trace.WriteLine("Utils.GetRowDecimal Err " & ex.Message)
		End Try
		Return Ret
	End Function

	''' <summary>
	''' Reads a Short field. Null and values outside -32768 to 32767 return 0.
	''' </summary>
	Public Function GetRowShort(ByVal dr As DataRow, ByVal FieldName As String) As Short
		Dim Ret As Short = 0
		Try
			If dr.IsNull(FieldName) Then
				Exit Try
			End If
			Ret = CShort(dr(FieldName))
		Catch ex As Exception
			Trace.WriteLine("Utils.GetRowShort Err " & ex.Message)
		End Try
		Return Ret
	End Function

	''' <summary>
	''' Reads a Double field. Null, an unknown column and conversion errors all return 0.
	''' </summary>
	Public Function GetRowDouble(ByVal dr As DataRow, ByVal FieldName As String) As Double
		Dim Ret As Double = 0
		Try
			If dr.IsNull(FieldName) Then
				Exit Try
			End If
			Ret = CDbl(dr(FieldName))
		Catch ex As Exception
			Trace.WriteLine("Utils.GetRowString Err " & ex.Message)
		End Try
		Return Ret
	End Function

#End Region

#Region "Get local WMI entry"

	''' <summary>
	''' Runs "SELECT &lt;field&gt; FROM &lt;class&gt;" against the local root\cimv2 namespace and
	''' returns that property from the first instance only. It returns "" when there are no
	''' instances and logs, with a dialog, any connection or query error.
	''' </summary>
	Public Function GetLocalWMIEntry(ByRef FieldName As String, ByRef WMIClass As String) As String
		Dim Result As String = ""
		Try
			' The scope path has no server part, so the query always runs on the local computer.
			Dim Scope As New ManagementScope("\ROOT\CIMV2")
			Scope.Connect()
			Dim Query As New ObjectQuery("SELECT " & FieldName & " FROM " & WMIClass)
			Dim Searcher As New ManagementObjectSearcher(Scope, Query)
			Dim Mo As ManagementObject
			' Exit For stops after one instance, so for classes with many instances the result
			' comes from whichever WMI returns first.
			For Each Mo In Searcher.Get()
				Result = CStr(Mo.GetPropertyValue(FieldName))
				Exit For
			Next
		Catch ex As Exception
			LogError("Utils.GetLocalWMIEntry", ex)
		End Try
		Return Result
	End Function
#End Region

#Region "Compare byte by byte"

	''' <summary>
	''' Reads each array as a big-endian unsigned number and returns True only when Array1 is
	''' strictly greater. For example {1,2} = 258 against {1,1} = 257 gives True, equal arrays give
	''' False, and an empty array counts as 0.
	''' </summary>
	Public Function CompareByteArray(ByVal Array1() As Byte, ByVal Array2() As Byte) As Boolean
		Trace.WriteLine("Utils.CompareByteArray")
		Dim Ret As Boolean = True
		Try
			Dim data As Integer
			' Decimal holds about 28 digits, so arrays longer than 12 bytes overflow. The error is
			' logged and True is returned.
			Dim N1 As Decimal = 0
			For Each data In Array1
				N1 = (N1 * 256) + data
			Next
			Dim N2 As Decimal = 0
			For Each data In Array2
				N2 = (N2 * 256) + data
			Next
			' Ret starts True, so it turns False only on an equal or smaller comparison.
			If N1 <= N2 Then
				Ret = False
			End If
		Catch ex As Exception
			LogError("Utils.CompareByteArray", ex)
		End Try
		Return Ret
	End Function

	Public Function BytesToIPAddress(ByVal Addr() As Byte) As String
		Dim Ret As String = ""
		Try
			If Addr Is Nothing OrElse Addr.Length <> 4 Then
				Exit Try
			End If
			Ret = CStr(Addr(0)) & "." & _
				CStr(Addr(1)) & "." & _
				CStr(Addr(2)) & "." & _
				CStr(Addr(3))
		Catch ex As Exception
			LogError("Utils.BytesToIPAddress", ex)
		End Try
		Return Ret
	End Function

#End Region

#Region "Select all rows in grid"

	' Recurses thru all rows in all bands and sets selected true !!
	Public Sub SelectAllGridRows(ByVal GridRows As Infragistics.Win.UltraWinGrid.RowsCollection, Optional ByVal Invert As Boolean = False)
		' Counts are collected only for the trace line. Invert flips each data row's selection,
		' while the default selects every data row.
		Try
			Dim totalRows As Integer = 0
			Dim totalGroupByRows As Integer = 0

			' Traverse the data structure 
			TraverseAllRows(GridRows, totalRows, totalGroupByRows, Invert)

			Trace.WriteLine("Utils.SelectAllGridRows " & totalRows & " " & totalGroupByRows)

		Catch ex As Exception
			LogError("Utils.SelectAllGridRows", ex)
		End Try

	End Sub

	' Recursively iterate thru all the rows in the grid and calculate statistics
	Private Sub TraverseAllRows( _
			ByVal rows As Infragistics.Win.UltraWinGrid.RowsCollection, _
			ByRef rowsCount As Integer, _
			ByRef groupByRowsCount As Integer, _
			ByVal Invert As Boolean)

		' Walks a rows collection depth-first. Group-by rows are counted but never selected; data
		' rows are counted and selected or toggled. Each row's child bands are visited
		' recursively, so nested rows at any depth are reached.
		Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow = Nothing
		Dim groupByRow As Infragistics.Win.UltraWinGrid.UltraGridGroupByRow
		Dim childBand As Infragistics.Win.UltraWinGrid.UltraGridChildBand = Nothing

		' Loop through the row in the collection
		For Each row In rows
			' Group-by rows are only headers, so their selection is left alone.
			If TypeOf (row) Is Infragistics.Win.UltraWinGrid.UltraGridGroupByRow Then
				groupByRow = CType(row, Infragistics.Win.UltraWinGrid.UltraGridGroupByRow)

				groupByRowsCount = groupByRowsCount + 1

			Else
				rowsCount = rowsCount + 1

				' With Invert on, selected rows become unselected and the rest become selected.
				' Each row is toggled once per call.
				If Invert Then
					row.Selected = Not row.Selected
				Else
					row.Selected = True
				End If

			End If

			' if the row has child bands, recurse into them
			If row.ChildBands IsNot Nothing Then
				' Loop through the child bands
				For Each childBand In row.ChildBands
					' The counts are passed ByRef, so totals from every nested band add to the
					' caller's figures.
					TraverseAllRows(childBand.Rows, rowsCount, groupByRowsCount, Invert)
				Next
			End If

		Next

	End Sub

#End Region

#Region "GetRegValue"

	''' <summary>
	''' Reads one value under HKEY_LOCAL_MACHINE as a string. A missing key, a missing value or an
	''' error gives Nothing.
	''' </summary>
	Public Function GetRegValue(ByVal keyPath As String, ByVal valueName As String) As String
		Dim result As String = Nothing
		Try
			Dim key As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey(keyPath)
			If key Is Nothing Then Exit Try
			result = CStr(key.GetValue(valueName))
			key.Close()
		Catch ex As Exception
			Trace.WriteLine("Utils.GetRegValue Err " & ex.Message)
		End Try
		Return result
	End Function

#End Region

#Region "Get DB Version from ctlDBVersion"

	''' <summary>
	''' Opens its own OLE DB connection through a data adapter, so it works before the main DBAccess
	''' is set up. It returns "Major.Minor.Revision", or "" unless ctlDBVersion holds exactly one
	''' row.
	''' </summary>
	Public Function GetDBVersion(ByVal ConnectionString As String) As String
		Dim VersionStr As String = ""

		Try
			Trace.WriteLine("Utils.GetDBVersion")
			Dim sql As String = "SELECT Major, Minor, Revision FROM ctlDBVersion"
			Dim da As System.Data.OleDb.OleDbDataAdapter
			da = New System.Data.OleDb.OleDbDataAdapter(sql, ConnectionString)
			Dim dt As DataTable = New DataTable
			da.Fill(dt)
			' More than one row counts as unknown, just like no rows.
			If dt.Rows.Count = 1 Then
				Dim Row As DataRow = dt.Rows(0)
				Dim Major As Integer = GetRowInteger(Row, "Major")
				Dim Minor As Integer = GetRowInteger(Row, "Minor")
				Dim Revision As Integer = GetRowInteger(Row, "Revision")
				VersionStr = CStr(Major) & "." & _
								CStr(Minor) & "." & _
								CStr(Revision)
				Trace.WriteLine("Utils.GetDBVersion Version " & VersionStr)
			End If

		Catch ex As Exception
			Trace.WriteLine("Utils.GetDBVersion Err " & ex.Message)
		End Try
		Return VersionStr

	End Function
#End Region

#Region "Get DB Upgrade file"

	''' <summary>
	''' Maps a database version to the upgrade script for that step, in the template folder. For
	''' example "7.0.7" gives "&lt;AppBase&gt;\&lt;TemplateFolder&gt;\Update Db Version
	''' 7-0-7-0.txt". It returns "UpToDate" for the current version and Nothing for any version not
	''' listed.
	''' </summary>
	Public Function GetUpgradeFile(ByVal CurrentVersion As String) As String
		Dim UpgradeFile As String = Nothing
		Try
			Trace.WriteLine("Utils.GetUpgradeFile " & CurrentVersion)
			Select Case CurrentVersion
				Case "7.0.5"
					Dim FullPath As String = UserSettings.AppBase & "\" & UserSettings.TemplateFolder & "\Update Db Version 7-0-5-0.txt"
					UpgradeFile = FullPath
				Case "7.0.6"
					Dim FullPath As String = UserSettings.AppBase & "\" & UserSettings.TemplateFolder & "\Update Db Version 7-0-6-0.txt"
					UpgradeFile = FullPath
				Case "7.0.7"
					Dim FullPath As String = UserSettings.AppBase & "\" & UserSettings.TemplateFolder & "\Update Db Version 7-0-7-0.txt"
					UpgradeFile = FullPath
				Case "7.0.8"
					Dim FullPath As String = UserSettings.AppBase & "\" & UserSettings.TemplateFolder & "\Update Db Version 7-0-8-0.txt"
					UpgradeFile = FullPath
				Case "7.0.9"
					Dim FullPath As String = UserSettings.AppBase & "\" & UserSettings.TemplateFolder & "\Update Db Version 7-0-9-0.txt"
					UpgradeFile = FullPath
				' "UpToDate" is a fixed marker, not a path. Callers must check for it before
				' opening the result as a file.
				Case "7.1.0"
					' up to date
					UpgradeFile = "UpToDate"
				Case Else
					' unkown version
					Trace.WriteLine("Utils.GetUpgradeFile Unknown version " & CurrentVersion)
			End Select
		Catch ex As Exception
			Trace.WriteLine("Utils.GetUpgradeFile Err " & ex.Message)
		End Try

		If UpgradeFile IsNot Nothing Then
			Trace.WriteLine("Utils.GetUpgradeFile -> " & UpgradeFile)
		End If
		Return UpgradeFile

	End Function
#End Region

#Region "Decode WMI data from remote WMI database"

	''' <summary>
	''' Converts one WMI property to display text. Scalars are converted with CStr, arrays of
	''' strings and numbers are joined with commas, and unsupported arrays or types give "". Errors
	''' are traced, never shown.
	''' </summary>
	Public Function DecodeWMIValue(ByRef pd As PropertyData) As String
		' Breaks down WMI information and returns as a string

		Dim Result As String = ""
		Try

			Dim Separator As String
			Dim StringArray() As String
			Dim StringItem As String
			Dim index As Integer
			Dim Byte8 As Byte
			Dim Byte16 As UInt16
			Dim Byte32 As UInt32
			Dim Byte64 As UInt64

			' The CIM type decides the conversion, because pd.Value can be a scalar or an array of
			' several different element types.
			Select Case pd.Type
				Case CimType.String
					' String or array of strings
					If pd.IsArray Then
						' Array of strings
						If pd.Value IsNot Nothing Then
							Try
								' A string array such as {"a","b","c"} becomes "a,b,c", and an
								' empty array gives "".
								StringArray = CType(pd.Value, String())
								index = 0
								For Each StringItem In StringArray
									If index > 0 Then
										Separator = ","
									Else
										Separator = ""
									End If
									Result &= Separator & StringItem
									index = index + 1
								Next
							Catch ex As Exception
								Trace.WriteLine("Utils.DecodeWMIValue Err " & ex.Message)
							End Try
						End If
					Else
						' Just one string so just copy string
						Result = CStr(pd.Value)
					End If

				Case CimType.Boolean
					If pd.IsArray Then
						' Not implemeted
					Else
						Result = CStr(pd.Value)
					End If

				Case CimType.Real32, CimType.Real64
					If pd.IsArray Then
						' Not implemeted
					Else
						Result = CStr(pd.Value)
					End If

				Case CimType.DateTime
					If pd.IsArray Then
						' Not implemeted as SMS provider does not return date time array(s)
						' as part of an inventory !!
					Else
						Result = CStr(pd.Value)
					End If

				' Unsigned values are cast to their exact .NET type, so large UInt64 values keep
				' every digit.
				Case CimType.UInt8, CimType.UInt16, CimType.UInt32, CimType.UInt64
					' Unsigned numbers
					If pd.IsArray Then
						' Numeric array
						If pd.Value IsNot Nothing Then
							Try
								Select Case pd.Type
									Case CimType.UInt8
										' A UInt8 array such as {192,168,1,1} becomes
										' "192,168,1,1".
										Dim bytes() As Byte = CType(pd.Value, Byte())
										index = 0
										For Each Byte8 In bytes
											If index > 0 Then
												Separator = ","
											Else
												Separator = ""
											End If
											Result &= Separator & Byte8.ToString
											index = index + 1
										Next

									Case CimType.UInt16
										Dim ints() As UInt16 = CType(pd.Value, UInt16())
										index = 0
										For Each Byte16 In ints
											If index > 0 Then
												Separator = ","
											Else
												Separator = ""
											End If
											Result &= Separator & Byte16.ToString
											index = index + 1
										Next

									Case CimType.UInt32
										Dim ints() As UInt32 = CType(pd.Value, UInt32())
										index = 0
										For Each Byte32 In ints
											If index > 0 Then
												Separator = ","
											Else
												Separator = ""
											End If
											Result &= Separator & Byte32.ToString
											index = index + 1
										Next

									Case CimType.UInt64
										Dim ints() As UInt64 = CType(pd.Value, UInt64())
										index = 0
										For Each Byte64 In ints
											If index > 0 Then
												Separator = ","
											Else
												Separator = ""
											End If
											Result &= Separator & Byte64.ToString
											index = index + 1
										Next
								End Select

							Catch ex As Exception
								Trace.WriteLine("Utils.DecodeWMIValue Err " & ex.Message)
							End Try
						End If
					Else
						' A null scalar makes the conversion throw. The catch leaves the result as
						' "".
						Try
							Select Case pd.Type
								Case CimType.UInt8
									Dim b8 As Byte = CByte(pd.Value)
									Result = b8.ToString
								Case CimType.UInt16
									Dim b16 As UInt16 = CUShort(pd.Value)
									Result = b16.ToString
								Case CimType.UInt32
									Dim b32 As UInt32 = CUInt(pd.Value)
									Result = b32.ToString
								Case CimType.UInt64
									Dim b64 As UInt64 = CULng(pd.Value)
									Result = b64.ToString
							End Select
						Catch ex As Exception
							Trace.WriteLine("Utils.DecodeWMIValue Err " & ex.Message)
						End Try
					End If

				Case CimType.SInt8, CimType.SInt16, CimType.SInt32, CimType.SInt64
					' Numbers
					If pd.IsArray Then
						' Numeric array
						If pd.Value IsNot Nothing Then
							Try
								' Every signed array is cast as Int32. An array of another element
								' type fails the cast, which is traced, and the result stays "".
								Dim Integers() As Integer = CType(pd.Value, Integer())
								index = 0
								For Each SmallNum As Integer In Integers
									If index > 0 Then
										Separator = ","
									Else
										Separator = ""
									End If
									Result &= Separator & SmallNum
									index = index + 1
								Next
							Catch ex As Exception
								Trace.WriteLine("Utils.DecodeWMIValue Err " & ex.Message)
							End Try
						End If
					Else
						' Just one number so just copy
						Try
							Result = CStr(pd.Value)
						Catch ex As Exception
							Trace.WriteLine("Utils.DecodeWMIValue Err " & ex.Message)
						End Try
					End If

				' References are returned as their CStr text. A null value throws inside the bare
				' Catch, and the result stays "".
				Case CimType.Reference
					' (Infrequently used, SMS provider does not return in a single WMI query)
					Try
						Result = CStr(pd.Value)
					Catch
					End Try

				Case Else
					Trace.WriteLine("Utils.DecodeWMIValue Unknown type -> " & pd.Type.ToString())

			End Select
		Catch ex As Exception
			Trace.WriteLine("Utils.DecodeWMIValue Err " & ex.Message)
		End Try

		Return Result

	End Function
#End Region

End Module
