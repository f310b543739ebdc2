Imports System.ServiceProcess
Imports System.Threading
Imports System.DirectoryServices
Imports System.Xml
Imports System.IO
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Windows.Forms

''' <summary>
''' Dialog that runs the whole import on a background thread started from Load and reports back by
''' posting message 1032 to its own window. The worker writes m_Status and the StatChanged handlers
''' write the progress fields, which WndProc then copies onto the label and bar. The caller must set
''' dest_db and SourceConnectionString before the form loads, because the worker reads both as soon
''' as it starts.
''' </summary>
Public Class frmImportgalnoFenDataStatus

	Const cMyClass As String = "frmImportgalnoFenDataStatus."

	''' <summary>
	''' Destination database; every write goes through it, grouped into one transaction for all
	''' packages, one for all licences and one per asset.
	''' </summary>
	Public dest_db As DBAccess

	''' <summary>
	''' Status text, progress maximum and progress value are shared between the worker and WndProc;
	''' each is written first and then announced with PostMessage, so the UI shows whatever values
	''' are current when message 1032 is handled.
	''' </summary>
	Private m_Status As String = ""
	Private m_ProgressMax As Integer
	Private m_Progress As Integer
	''' <summary>
	''' Set by the Closing handler and read by the worker only at the top of each asset iteration,
	''' so the package and licence steps always run to their end before a cancel takes effect.
	''' </summary>
	Dim m_Abort As Boolean = False

	''' <summary>
	''' Recreated for each asset; because these are WithEvents fields, assigning a new instance
	''' moves the StatChanged handlers onto it.
	''' </summary>
	Private WithEvents m_AssetToXML As AssetToXML
	Private WithEvents m_LoadAsset As LoadAsset

	Dim m_WorkerThread As System.Threading.Thread

	Dim m_SourceConnectionString As String

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private Sub frmImportgalnoFenDataStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			Trace.WriteLine("frmImportgalnoFenDataStatus.frmImportgalnoFenDataStatus_Load")

			'' Start a worker thread
			m_WorkerThread = New System.Threading.Thread(AddressOf WorkerThread)
			m_WorkerThread.Name = "Import v6 data to v7"
			' The thread runs at below-normal priority; a failure to start is only logged, leaving
			' the dialog open with an empty status.
			m_WorkerThread.Priority = System.Threading.ThreadPriority.BelowNormal
			m_WorkerThread.Start()

		Catch ex As Exception
			Utils.LogError("frmImportgalnoFenDataStatus.frmImportgalnoFenDataStatus_Load", ex, False)
		End Try
	End Sub

	''' <summary>
	''' Runs the import in four steps: collect the source AIDs that need packages, copy those
	''' packages with their signatures, copy licence records that map to a copied package, then
	''' export and load each asset. A failure in the collection or licence steps is logged and the
	''' run goes on; any other exception ends the run through the outer handler.
	''' </summary>
	Private Sub WorkerThread()
		Dim source_db As New DBAccess
		Dim msg As String

		Dim lstream As System.IO.StreamWriter = Nothing

		' Keyed by source AID; each value stays Nothing until its package is copied with an
		' identifying signature, then holds an ArrayList of the new package id, the source package
		' row and that signature row.
		Dim v6_assets As Hashtable
		Dim v7_packages As ArrayList
		Dim v6_row As DataRow
		Dim v6_aid As Integer

		Try
			'' Open the log file.
			Dim afile As String
			afile = UserSettings.UserBase + "\" + UserSettings.Upgrade_LogFileName
			' Any earlier log is deleted so the file holds only this run.
			If System.IO.File.Exists(afile) Then System.IO.File.Delete(afile)
			lstream = New StreamWriter(afile)
			lstream.WriteLine("")
			lstream.WriteLine("Import started " + Date.Now.ToLongDateString + " " + Date.Now.ToShortTimeString)
			lstream.WriteLine("")

			v6_assets = New Hashtable


			m_Status = "Opening data source"
			lstream.WriteLine(m_Status)
			API.PostMessage(Handle, WM_UPDATE_IMPORTSTATUS, 0, 0)

			Dim dt As DataTable

			Try
				lstream.WriteLine("From: " + m_SourceConnectionString)
				source_db.ConnectionString = m_SourceConnectionString

				'' Check the database version
				msg = "SELECT Major, Minor, Revision FROM ctlDBVersion"
				lstream.WriteLine("From: " + msg)
				dt = New DataTable
				source_db.FillDataTable(msg, dt)
				If dt.Rows.Count = 0 Then
					lstream.WriteLine("Failed to get database version -> EXIT")
					' Exit Try leaves only this inner block, so the manually assigned AIDs and all
					' later steps still run when the version can't be read.
					Exit Try
				End If
				v6_row = dt.Rows(0)
				lstream.WriteLine("DB Version {0} {1} {2}", Utils.GetRowString(v6_row, "Major"), Utils.GetRowString(v6_row, "Minor"), Utils.GetRowString(v6_row, "Revision"))
				lstream.WriteLine("")

				lstream.WriteLine("**** Software license records ****")
				lstream.WriteLine("")
				msg = "SELECT DISTINCT AID FROM SWPacLicences"
				lstream.WriteLine("From: " + msg)
				dt = New DataTable
				source_db.FillDataTable(msg, dt)
				lstream.WriteLine("Found " + CStr(dt.Rows.Count))
				For Each v6_row In dt.Rows
					v6_aid = Utils.GetRowInteger(v6_row, "AID", 0, True)
					lstream.WriteLine(CStr(v6_aid) + " is required")
					' An AID can appear in both queries; the Contains check keeps one entry per
					' AID.
					If Not v6_assets.Contains(v6_aid) Then
						v6_assets.Add(v6_aid, Nothing)
					End If
				Next
			Catch ex As Exception
				msg = "Err " + ex.Message
				Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
				lstream.WriteLine(msg)
			End Try

			dt = New DataTable
			Try
				lstream.WriteLine("")
				lstream.WriteLine("**** Manually assigned records ****")
				lstream.WriteLine("")

				msg = "SELECT DISTINCT AID FROM SWSignatureData WHERE ManResolveFlag = 1"
				lstream.WriteLine("From: " + msg)
				source_db.FillDataTable(msg, dt)
				lstream.WriteLine("Found " + CStr(dt.Rows.Count))
				For Each v6_row In dt.Rows
					v6_aid = Utils.GetRowInteger(v6_row, "AID", 0, True)
					lstream.WriteLine(CStr(v6_aid) + " is required")
					If Not v6_assets.Contains(v6_aid) Then
						v6_assets.Add(v6_aid, Nothing)
					End If
				Next
			Catch ex As Exception
				msg = "Err " + ex.Message
				Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
				lstream.WriteLine(msg)
			End Try

			Dim cnt As Integer = 1
			Dim defined_assets As New ArrayList

			lstream.WriteLine("")
			lstream.WriteLine("Total to load " + CStr(v6_assets.Keys.Count))
			' The keys are copied to a list because the loop below sets Hashtable values, and
			' enumerating the Hashtable itself while doing so would fail.
			For Each v6_aid In v6_assets.Keys
				defined_assets.Add(v6_aid)
			Next

			lstream.WriteLine("")
			lstream.WriteLine("**** Load defined software records ****")
			lstream.WriteLine("")
			dest_db.BeginTransaction()

			For Each v6_aid In defined_assets
				' For example the third of ten AIDs shows "Loading defined software 3 of 10"; cnt
				' advances even when no package row is found, so the count stays aligned with the
				' list.
				m_Status = "Loading defined software " & cnt & " of " & defined_assets.Count
				lstream.WriteLine("")
				lstream.WriteLine(m_Status)
				lstream.Flush()
				API.PostMessage(Handle, WM_UPDATE_IMPORTSTATUS, 0, 0)
				Dim v7_company As String
				Dim v7_product As String
				Dim v7_majorversion As String
				Dim v7_minorversion As String
				Dim v7_protected As Integer

				Dim v7_pacid As Integer
				Dim v7_defaultsigRow, signatureRow As DataRow

				msg = "SELECT Company, CryPackage, MajorVersion,MinorVersion, Protected FROM SWPackage WHERE AID = " & v6_aid
				lstream.WriteLine("From: " + msg)
				dt = New DataTable
				source_db.FillDataTable(msg, dt)
				If dt.Rows.Count > 0 Then
					v6_row = dt.Rows(0)
					v7_company = Utils.GetRowString(v6_row, "Company")
					v7_product = Utils.GetRowString(v6_row, "CryPackage")
					v7_majorversion = Utils.GetRowString(v6_row, "MajorVersion")
					v7_minorversion = Utils.GetRowString(v6_row, "MinorVersion")
					v7_protected = Utils.GetRowInteger(v6_row, "Protected", 0, True)
					' The package is created from the product name after EnDeCrypt, while the row
					' kept in v7_packages still holds the raw CryPackage value that the licence
					' step passes through EnDeCrypt itself; a result of -1 leaves the AID
					' unmapped.
					v7_pacid = Utils.GetOrAddSWPackage(dest_db, v7_company, Utils.EnDeCrypt(v7_product), v7_majorversion, v7_minorversion, v7_protected, lstream)
					If v7_pacid = -1 Then
						msg = "Failed to create package -> '" + v7_company + "' '" + Utils.EnDeCrypt(v7_product) + "'"
						Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
						lstream.WriteLine(msg)
					Else

						v7_defaultsigRow = Nothing

						v7_packages = New ArrayList
						v7_packages.Add(v7_pacid)
						' The order 0 = new package id, 1 = source package row, 2 = identifying
						' signature row is what the licence step reads back by index.
						v7_packages.Add(v6_row)

						'Now get the signatures for this package
						msg = "SELECT FileName, Magic, [Size], Identifying FROM SWSignatureData WHERE AID = " & v6_aid
						dt = New DataTable
						lstream.WriteLine("From: " + msg)
						source_db.FillDataTable(msg, dt)
						For Each signatureRow In dt.Rows
							Dim v7_filename As String = Utils.GetRowString(signatureRow, "FileName")
							Dim v7_magic As Integer = Utils.GetRowInteger(signatureRow, "Magic", 0, True)
							Dim v7_size As Integer = Utils.GetRowInteger(signatureRow, "Size", 0, True)
							Dim v7_identifying As Integer = Utils.GetRowInteger(signatureRow, "Identifying", 0, True)
							lstream.WriteLine("FileName '" + Utils.EnDeCrypt(v7_filename) + "' Magic " + CStr(v7_magic) + " Size " + CStr(v7_size))
							' Only the first signature with Identifying = 1 becomes the default;
							' later identifying rows are still copied but not used for the licence
							' mapping.
							If (v7_defaultsigRow Is Nothing) And (v7_identifying = 1) Then
								lstream.WriteLine("Is Identifying")
								v7_defaultsigRow = signatureRow
							End If
							Try
								' Each signature is stored under the new package id rather than
								' the source AID, with Source 'U', ManResolveFlag 1 and ManPacSent
								' 0; single quotes in the file name are doubled, so x'y is written
								' as x''y. A failed insert is logged and the remaining signatures
								' continue.
								msg = "INSERT INTO SWSignatureData(AID, FileName, Magic, [Size], Identifying, Source, ManResolveFlag, ManPacSent) VALUES (" & v7_pacid & ",'" & v7_filename.Replace("'", "''") & "'," & v7_magic & "," & v7_size & "," & v7_identifying & ",'U', 1, 0)"
								lstream.WriteLine("  To: " + msg)
								dest_db.ExecuteNonQuery(msg)
							Catch ex As Exception
								msg = "Err " + ex.Message
								Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
								lstream.WriteLine(msg)
							End Try
						Next

						' Without an identifying signature the Hashtable value stays Nothing, so
						' any licence for this AID is later logged as not mapped.
						If v7_defaultsigRow Is Nothing Then
							msg = "No identifying row found AID " & v6_aid
							lstream.WriteLine(msg)
							Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
						Else
							v7_packages.Add(v7_defaultsigRow)
							v6_assets.Item(v6_aid) = v7_packages
						End If
					End If

				End If
				cnt += 1

			Next
			' All package and signature inserts are committed together here.
			dest_db.Commit()

			dest_db.BeginTransaction()
			dt = New DataTable
			Try
				lstream.WriteLine("")
				lstream.WriteLine("**** Load Software licence records ****")
				lstream.WriteLine("")

				msg = "SELECT AID, SWPacLicenceSerialNumber, SWPacLicenceType, SWPacLicenceLimit, SWPacLicencee, SWPacComments, SWPacInfo1, SWPacInfo2, SWPacInfo3 FROM SWPacLicences"
				lstream.WriteLine("From: " + msg)
				source_db.FillDataTable(msg, dt)
				cnt = 1
				For Each v6_row In dt.Rows
					m_Status = "Loading software licences " & cnt & " of " & dt.Rows.Count
					lstream.WriteLine("")
					lstream.WriteLine(m_Status)
					lstream.Flush()
					API.PostMessage(Handle, WM_UPDATE_IMPORTSTATUS, 0, 0)

					v6_aid = Utils.GetRowInteger(v6_row, "AID", 0, True)
					Dim v6_serial As String = Utils.GetRowString(v6_row, "SWPacLicenceSerialNumber")
					Dim v6_type As String = Utils.GetRowString(v6_row, "SWPacLicenceType")
					Dim v6_limit As Integer = Utils.GetRowInteger(v6_row, "SWPacLicenceLimit", 0, True)
					Dim v6_licensee As String = Utils.GetRowString(v6_row, "SWPacLicencee")
					Dim v6_info1 As String = Utils.GetRowString(v6_row, "SWPacInfo1")
					Dim v6_info2 As String = Utils.GetRowString(v6_row, "SWPacInfo2")
					Dim v6_info3 As String = Utils.GetRowString(v6_row, "SWPacInfo3")
					Dim v6_comments As String = Utils.GetRowString(v6_row, "SWPacComments")

					' Only AIDs whose package copy ended with an identifying signature carry a
					' list; licences for any other AID fall to the "Failed to map" branch.
					If v6_assets.Contains(v6_aid) AndAlso Not v6_assets.Item(v6_aid) Is Nothing Then
						Dim list As ArrayList = CType(v6_assets.Item(v6_aid), ArrayList)
						Dim v7_pacid As Integer = CInt(list(0))
						Dim v6_asset_package As DataRow = CType(list(1), DataRow)
						Dim v7_asset_company As String = Utils.GetRowString(v6_asset_package, "Company")
						Dim v7_asset_product As String = Utils.GetRowString(v6_asset_package, "CryPackage")
						Dim v7_majorversion As String = Utils.GetRowString(v6_asset_package, "MajorVersion")
						Dim v7_minorversion As String = Utils.GetRowString(v6_asset_package, "MinorVersion")
						Dim v7_filename As String = ""
						Dim v7_magic As Integer
						Dim v7_size As Integer

						If Not list(2) Is Nothing Then
							Dim v7_default_sig As DataRow = CType(list(2), DataRow)
							v7_filename = Utils.EnDeCrypt(Utils.GetRowString(v7_default_sig, "FileName"))
							v7_magic = Utils.GetRowInteger(v7_default_sig, "Magic", 0, True)
							v7_size = Utils.GetRowInteger(v7_default_sig, "Size", 0, True)
						End If

						Dim v7_sw_vendor As String = v7_asset_company
						' The licence name joins the decoded product with both version parts, e.g.
						' product Reader with versions 9 and 1 gives "Reader 9 1"; vendor, name
						' and serial are used again below to find the new row.
						Dim v7_sw_package As String = Utils.EnDeCrypt(v7_asset_product) + " " + v7_majorversion + " " + v7_minorversion
						msg = "INSERT INTO LicenseMapper (Name, Vendor, LicenseSerialNum, LicenseType, NumLicenses, Licensee, Info1, Info2, Info3, Comments) VALUES ('" + v7_sw_package.Replace("'", "''") + "','" + v7_sw_vendor.Replace("'", "''") + "','" + v6_serial.Replace("'", "''") + "','" + v6_type.Replace("'", "''") + "'," & v6_limit & ",'" + v6_licensee.Replace("'", "''") + "','" + v6_info1.Replace("'", "''") + "','" + v6_info2.Replace("'", "''") + "','" + v6_info3.Replace("'", "''") + "','" + v6_comments.Replace("'", "''") + "')"
						Try
							lstream.WriteLine("  To: " + msg)
							dest_db.ExecuteNonQuery(msg)

							' The new LicID is found by vendor, name and serial instead of being
							' returned by the insert; an empty or missing result skips the details
							' row.
							msg = "SELECT LicID FROM LicenseMapper WHERE Vendor = '" + v7_sw_vendor.Replace("'", "''") + "' AND Name = '" + v7_sw_package.Replace("'", "''") + "' AND LicenseSerialNum = '" + v6_serial.Replace("'", "''") + "'"
							lstream.WriteLine("From: " + msg)
							msg = dest_db.ExecuteScalar(msg)
							If Not msg Is Nothing AndAlso msg.Length > 0 Then
								Dim v7_LicID As Integer = Integer.Parse(msg)
								Dim v6_message As String = v7_sw_vendor + " - " + Utils.EnDeCrypt(v7_asset_product) + " v " + v7_majorversion + " " + v7_minorversion
								' The details row ties the licence to the copied package as a
								' File_match entry, with Value1 to Value4 holding the default
								' signature's file name, size and magic and the new package id.
								msg = "INSERT INTO LicenseMapperDetails(LicID, MapperType, Message, Value1, Value2, Value3, Value4) VALUES (" & v7_LicID & ", '" & Utils.LicenseMapperType.File_match.ToString & "','" & v6_message.Replace("'", "''") & "','" & v7_filename.Replace("'", "''") & "'," & v7_size & "," & v7_magic & "," & v7_pacid & ")"
								lstream.WriteLine("  To: " + msg)
								dest_db.ExecuteNonQuery(msg)
							End If
						Catch ex As Exception
							msg = "Err " + ex.Message
							Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
							lstream.WriteLine(msg)
						End Try
					Else
						msg = "Failed to map AID " & v6_aid
						lstream.WriteLine(msg)
						Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
					End If
					cnt += 1
				Next

			Catch ex As Exception
				msg = "Err " + ex.Message
				Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
				lstream.WriteLine(msg)
			End Try
			' Licence inserts are committed as one batch even after an error in the block above,
			' keeping the rows written before it.
			dest_db.Commit()

			lstream.WriteLine("")
			lstream.WriteLine("**** Now the assets ****")
			lstream.WriteLine("")
			msg = "SELECT AID FROM Asset ORDER BY AssetType, AssetID"
			dt = New DataTable
			source_db.FillDataTable(msg, dt)
			cnt = 1
			For Each v6_row In dt.Rows

				If m_Abort Then
					Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread Abort requested")
					Exit For
				End If

				m_Status = "Reading Asset " & cnt & " of " & dt.Rows.Count
				API.PostMessage(Handle, WM_UPDATE_IMPORTSTATUS, 0, 0)
				Application.DoEvents()
				v6_aid = Utils.GetRowInteger(v6_row, "AID", 0, True)

				Dim ms As New MemoryStream
				' Each asset is exported to XML in memory; a Status of "" after GenerateAgentData
				' means success, anything else is traced and the asset is skipped.
				m_AssetToXML = New AssetToXML(source_db, v6_aid, ms, AddressOf AssetExportComplete)
				m_AssetToXML.GenerateAgentData()

				If m_AssetToXML.Status = "" Then	'' Success!
					' The stream is rewound so the parse starts at the first byte the export
					' wrote.
					ms.Seek(0, SeekOrigin.Begin)
					Dim asset As New XmlDocument
					asset.Load(ms)

					m_Status = "Loading Asset " & cnt & " of " & dt.Rows.Count
					lstream.WriteLine(m_Status)
					lstream.Flush()
					API.PostMessage(Handle, WM_UPDATE_IMPORTSTATUS, 0, 0)
					Application.DoEvents()

					m_LoadAsset = New LoadAsset(AddressOf LoadAssetComplete, asset, dest_db, Handle)
					' Each asset gets its own transaction, so assets loaded before a later failure
					' or a licence-limit stop stay committed.
					dest_db.BeginTransaction()
					m_LoadAsset.LoadFromXMLDoc()
					dest_db.Commit()

					' On reaching the licence limit the user is told, shown a help page when an
					' internet connection is available, and the run ends through Exit Try, which
					' skips the completion lines and leaves DialogResult unset before Finally and
					' Hide run.
					If m_LoadAsset.LicenceLimitReached Then
						lstream.WriteLine("Licence limit reached")
						Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread Licence limit reached")
						Dim frm As New frmShowMessage
						frm.Text = "galnoFen"
						frm.Message = "Licence limit reached"
						frm.ShowDialog(Me)
						Application.DoEvents()

						If Utils.InternetOK() Then
							Dim buyform As New frmWebBrowser
							buyform.AxWebBrowser1.Navigate("http://helpdesk.example/ics/support/default.asp?deptID=1808&task=knowledge&questionID=155")
							buyform.WinSize = New Size(800, 700)
							buyform.ShowDialog(Me)
							buyform.Dispose()
						End If
						Exit Try
					End If

				Else
					msg = "Err from AssetToXML: " + m_AssetToXML.Status
					Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread " + msg)
				End If

				cnt += 1

			Next

			lstream.WriteLine("")
			lstream.WriteLine("Complete " & Date.Now.ToLongDateString & " " & Date.Now.ToShortTimeString)
			lstream.WriteLine("")

			Trace.WriteLine("frmImportgalnoFenDataStatus.WorkerThread Complete")

			m_Status = "Load complete"
			API.PostMessage(Handle, WM_UPDATE_IMPORTSTATUS, 0, 0)

			' The two-second pause keeps "Load complete" on screen before DialogResult is set to
			' OK.
			System.Threading.Thread.Sleep(2000)

			Me.DialogResult = DialogResult.OK

		Catch ex As Exception
			msg = "Err " + ex.Message
			If Not lstream Is Nothing Then lstream.WriteLine(msg)
			Utils.LogError("frmImportgalnoFenDataStatus.WorkerThread", ex, False)
		Finally
			' The source connection is always shut down and the log flushed and closed, however
			' the run ended.
			source_db.Shutdown()
			If Not lstream Is Nothing Then lstream.Flush() : lstream.Close()
		End Try
		' Hide runs on every path, including errors and the licence-limit stop, on the form's own
		' thread (a Hide from this worker thread hangs the window system under Mono).
		Me.BeginInvoke(New MethodInvoker(AddressOf Hide))
	End Sub

	Private Sub LoadAssetComplete()
		Trace.WriteLine("frmImportgalnoFenDataStatus.LoadAssetComplete")
	End Sub

	Private Sub AssetExportComplete(ByVal Status As String)
		Trace.WriteLine("frmImportgalnoFenDataStatus.AssetExportComplete")
	End Sub

	''' <summary>
	''' When the form is shown modally, setting DialogResult closes it, and the Closing handler then
	''' sets m_Abort so the worker stops before its next asset; disabling the button prevents a
	''' second request.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
		Me.DialogResult = DialogResult.Cancel
		btnCancel.Enabled = False
	End Sub

	''' <summary>
	''' Message 1032 is the worker's refresh signal; the label and bar are updated here from the
	''' shared fields, and MyBase.WndProc runs in Finally so every message still gets normal
	''' processing.
	''' </summary>
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		Try
			Select Case m.Msg
				Case WM_UPDATE_IMPORTSTATUS
					lblStatus.Text = m_Status
					ProgressBar1.Maximum = m_ProgressMax
					ProgressBar1.Value = m_Progress
			End Select
		Catch ex As Exception
			Utils.LogError("frmImportgalnoFenDataStatus.WndProc", ex, False)
		Finally
			MyBase.WndProc(m)
		End Try

	End Sub

	''' <summary>
	''' The progress fields are set only by the two StatChanged handlers, so the bar moves only
	''' during the asset step and keeps its last values during the package and licence steps.
	''' </summary>
	Private Sub ImportAssetStatus(ByVal sender As Object, ByVal e As AssetToXMLEventArgs) Handles m_AssetToXML.StatChanged
		m_ProgressMax = e.MaxProgress
		m_Progress = e.Progress
		API.PostMessage(Handle, WM_UPDATE_IMPORTSTATUS, 0, 0)
	End Sub

	Private Sub LoadAssetStatus(ByVal sender As Object, ByVal e As LoadAssetEventArgs) Handles m_LoadAsset.StatChanged
		m_ProgressMax = e.MaxProgress
		m_Progress = e.Progress
		API.PostMessage(Handle, WM_UPDATE_IMPORTSTATUS, 0, 0)
	End Sub

	''' <summary>
	''' Closing only raises the flag; it does not wait for the worker thread.
	''' </summary>
	Private Sub frmImportgalnoFenDataStatus_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Trace.WriteLine("frmImportgalnoFenDataStatus.frmImportgalnoFenDataStatus_Closing")
		m_Abort = True
	End Sub


	''' <summary>
	''' Read by the worker when it opens the source, so it must be set before the form loads.
	''' </summary>
	Public Property SourceConnectionString() As String
		Get
			Return m_SourceConnectionString
		End Get
		Set(ByVal Value As String)
			m_SourceConnectionString = Value
		End Set
	End Property

End Class
