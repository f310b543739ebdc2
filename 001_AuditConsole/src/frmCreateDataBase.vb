Option Strict On
Option Explicit On 
Imports CommonRoutines

Partial Public Class frmCreateDataBase
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Shows progress while a CreateDatabase object makes or upgrades the database, then reports
	''' the outcome through Result and DialogResult. Load is wired up in the constructor.
	''' StatChanged events from m_CreateDB move the progress bar. Cancel only raises stop flags, and
	''' the form closes once ThreadComplete runs. ThreadComplete moves itself onto the UI thread,
	''' picks the DialogResult from the abort flag and m_CreateDB.Result, and then hides the form.
	''' </summary>
	Private Const cMyClass As String = "frmCreateDataBase."

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		AddHandler Load, AddressOf frmCreateDataBase_Load
	End Sub

	''' <summary>
	''' Stays empty on success; after ThreadComplete it holds either the cancel message or the error
	''' text copied from m_CreateDB.Result.
	''' </summary>
	Public Result As String = ""
	Private m_DBTypeToCreate As CreateDatabase.DB_Type
    Private m_JetFileName As String
	Private m_Connection As String
	Private m_FirstTime As Boolean
	Private WithEvents m_CreateDB As CreateDatabase
	''' <summary>
	''' Set by Cancel and read by ThreadComplete so that a cancellation is reported ahead of any
	''' error text.
	''' </summary>
	Private m_ThreadAbort As Boolean
	Private m_CreateDBThread As Threading.Thread

    Private m_UpgradeRequired As Boolean = False

    Property UpgradeRequired() As Boolean
        Get
            Return m_UpgradeRequired
        End Get
        Set(ByVal Value As Boolean)
            m_UpgradeRequired = Value
        End Set
    End Property

	Property FirstTime() As Boolean
		Get
			Return m_FirstTime
		End Get
		Set(ByVal Value As Boolean)
			m_FirstTime = Value
		End Set
	End Property

	Property DBTypeToCreate() As CreateDatabase.DB_Type
		Get
			Return m_DBTypeToCreate
		End Get
		Set(ByVal Value As CreateDatabase.DB_Type)
			m_DBTypeToCreate = Value
		End Set
	End Property

    Property JetFileName() As String
        Get
            Return m_JetFileName
        End Get
        Set(ByVal Value As String)
            m_JetFileName = Value
        End Set
    End Property

	Property Connection() As String
		Get
			Return m_Connection
		End Get
		Set(ByVal Value As String)
			m_Connection = Value
		End Set
	End Property

	''' <summary>
	''' Sets up the database maker from the properties and starts it on a worker thread as soon as
	''' the form loads. A Jet database keeps its software and system sections in two files named
	''' after the user file, e.g. C:\a.mdb gives C:\a_Software.mdb and C:\a_System.mdb. An upgrade
	''' runs the upgrade script for the database's current version instead of the schema script.
	''' </summary>
	Private Sub frmCreateDataBase_Load(ByVal sender As Object, ByVal e As EventArgs)
		Trace.WriteLine("frmCreateDataBase.frmCreateDataBase_Load")
		Try
			m_CreateDB = New CreateDatabase(AddressOf ThreadComplete)
			m_CreateDB.DBType = m_DBTypeToCreate
			m_CreateDB.ConnectionString = m_Connection
			Dim JetBase As String = IO.Path.ChangeExtension(m_JetFileName, Nothing)
			m_CreateDB.JetUserDBFileName = m_JetFileName
			m_CreateDB.JetSoftwareFileName = JetBase & "_Software.mdb"
			m_CreateDB.JetSystemFileName = JetBase & "_System.mdb"
			m_CreateDB.ReMakeAll = m_FirstTime
			If m_UpgradeRequired Then
				ChangeTitleToUpgrade()
				m_CreateDB.DDLSchemaFile = Utils.GetUpgradeFile(Utils.GetDBVersion(m_Connection))
			Else
				m_CreateDB.DDLSchemaFile = UserSettings.AppBase & "\" & UserSettings.TemplateFolder & "\" & UserSettings.DDLCmdsFile
			End If
			m_CreateDBThread = New Threading.Thread(AddressOf m_CreateDB.Start)
			m_CreateDBThread.Name = "Create Database"
			m_CreateDBThread.Start()
		Catch ex As Exception
			Utils.LogError(cMyClass & "frmCreateDataBase_Load", ex, False)
		End Try
	End Sub

	''' <summary>
	''' Nothing closes here: the flags make the work stop, and ThreadComplete later sets the result.
	''' Disabling the button prevents repeat clicks.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Trace.WriteLine("frmCreateDataBase.btnCancel_Click")
		Try
			'this tells the thread running to stop
			m_ThreadAbort = True
			'and just in case
			m_CreateDB.StopNow = True
			btnCancel.Enabled = False
		Catch ex As Exception
			Utils.LogError(cMyClass & "btnCancel_Click", ex, False)
		End Try
	End Sub

    Private Sub ChangeTitleToUpgrade()
        Text = "Upgrade database"
        ' Only the word Making in the label is swapped, so the rest of the designer text is kept.
        lblMessage.Text = lblMessage.Text.Replace("Making", "Upgrading")
    End Sub

	Public Delegate Sub ThreadCompleteInvoke()
	''' <summary>
	''' When called from another thread, it re-invokes itself on the UI thread through the delegate
	''' and returns, so the DialogResult and Hide calls below always run on the UI thread.
	''' </summary>
	Private Sub ThreadComplete()
		Trace.WriteLine("frmCreateDataBase.ThreadComplete")
		Try
			If Me.InvokeRequired Then
				'well done to http://www.codeproject.com/csharp/delegatesforsimpletask.asp
				'their article very clearly explains this section
				Trace.WriteLine("frmCreateDataBase.ThreadComplete InvokeRequired")
				Dim d As New ThreadCompleteInvoke(AddressOf ThreadComplete)
				Me.Invoke(d)
				Return
			End If

			' Cancellation takes priority over any error. Otherwise any non-empty
			' m_CreateDB.Result gives Abort, and an empty one gives OK.
			If m_ThreadAbort Then
				Result = "Audit canceled by user"
				DialogResult = System.Windows.Forms.DialogResult.Abort
			ElseIf m_CreateDB.Result.Length > 0 Then
				'failed
                Result = m_CreateDB.Result
				DialogResult = System.Windows.Forms.DialogResult.Abort
			Else
				'Success
				DialogResult = System.Windows.Forms.DialogResult.OK
			End If
			'even if there were no changes we need to hide it here
			Hide()
		Catch ex As Exception
			Utils.LogError(cMyClass & "ThreadComplete", ex, False)
		End Try

	End Sub

	Private Sub NoteProgress(ByVal sender As System.Object, ByVal e As CreateDBEventArgs) Handles m_CreateDB.StatChanged
		Try
			' Raised on the worker thread: the bar is moved on the form's own thread.
			If InvokeRequired Then BeginInvoke(New CreateDBEventHandler(AddressOf NoteProgress), sender, e) : Return
			' Any exception while setting the value, such as a progress outside the bar's range,
			' is swallowed so that progress reporting cannot disturb the build.
			ProgressBar1.Value = e.Progress
		Catch ex As Exception
		End Try
	End Sub

	Private Sub frmCreateDataBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		' KeyPreview is on in the designer, so F1 reaches the form even when the button has focus.
		If e.KeyCode = Keys.F1 Then
			Try
				Help.ShowHelp(Me, UserSettings.HelpFileName)
			Catch ex As Exception
				Utils.LogError(cMyClass & "frmCreateDataBase_KeyDown", ex, False)
			End Try
		End If
	End Sub

End Class
