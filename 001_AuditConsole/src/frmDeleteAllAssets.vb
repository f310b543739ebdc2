Option Strict On
Option Explicit On 
Imports CommonRoutines

Partial Public Class frmDeleteAllAssets
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Deletes assets on a BelowNormal-priority thread that starts when the form loads, showing
	''' progress and allowing cancel. If ToDeleteList is set, each entry is taken as an AssetID
	''' whose AID is looked up and deleted. If it is not set, every AID in Asset is deleted. Cancel
	''' sets m_StopNow, which the loop checks before each delete, and the form then hides with
	''' Cancel or OK.
	''' </summary>
	Private Const cMyClass As String = "frmDeleteAllAssets."

	''' <summary>
	''' Must be assigned before the form loads, because Load starts the thread that queries it.
	''' </summary>
	Public db As DBAccess
	Private m_StopNow As Boolean = False
	Private m_Thread As Threading.Thread
	Private m_hWnd As IntPtr                                'used to find the calling form
	''' <summary>
	''' List of AssetID values. Nothing means delete every asset, and an empty list deletes nothing.
	''' </summary>
	Private m_ToDeleteList As ArrayList

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    Property ToDeleteList() As ArrayList
        Get
            Return m_ToDeleteList
        End Get
        Set(ByVal Value As ArrayList)
            m_ToDeleteList = Value
        End Set
    End Property

    Property Main_hWnd() As IntPtr
        Get
            Return m_hWnd
        End Get
        Set(ByVal Value As IntPtr)
            m_hWnd = Value
        End Set
    End Property

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Trace.WriteLine("frmDeleteAllAssets.btnCancel_Click")
		m_StopNow = True
	End Sub

	Private Sub frmDeleteAllAssets_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Trace.WriteLine("frmDeleteAllAssets.frmDeleteAllAssets_Load")
		m_Thread = New System.Threading.Thread(AddressOf DeleteAllAssets)
		m_Thread.Name = "Delete All Assets"
		m_Thread.Priority = Threading.ThreadPriority.BelowNormal
		m_Thread.Start()
	End Sub

	Private Sub DeleteAllAssets()
		Try
            Dim loop1 As Integer
            If Not m_ToDeleteList Is Nothing Then
                ' An empty list leaves without deleting anything and skips the delete-all path,
                ' yet still ends with OK.
                If m_ToDeleteList.Count = 0 Then Exit Try
                ' The form's controls are set on its own thread, through Invoke.
                Invoke(New MethodInvoker(Sub()
                                             Text = "Delete selected assets"
                                             ProgressBar1.Maximum = m_ToDeleteList.Count
                                         End Sub))
                loop1 = 0
                For Each row As Object In m_ToDeleteList
                    ' The bar shows items already finished, so 4 items show 0, 1, 2 and 3 and
                    ' never reach Maximum.
                    Invoke(New MethodInvoker(Sub() ProgressBar1.Value = loop1))
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(50)
                    ' The pause just before this check gives a Cancel click time to register
                    ' before the next delete.
                    If m_StopNow Then Exit Try
                    ' Single quotes in the entry are doubled so that the value stays inside the
                    ' SQL string literal.
                    Dim AID As String = db.ExecuteScalar("SELECT AID FROM Asset WHERE AssetID = '" & Replace(CStr(row), "'", "''") & "'")
                    ' A non-numeric AID makes Integer.Parse throw. The exception is logged below,
                    ' which ends the loop.
                    Utils.DeleteAID(db, Integer.Parse(AID), m_hWnd, True, False)
                    loop1 += 1
                Next
                ' Leaves before the delete-all query, so a supplied list never deletes other
                ' assets.
                Exit Try
            End If

			Dim dt As New DataTable
			db.FillDataTable("SELECT AID FROM Asset", dt)
			Invoke(New MethodInvoker(Sub() ProgressBar1.Maximum = dt.Rows.Count))
			loop1 = 0

			For Each dr As DataRow In dt.Rows
				Invoke(New MethodInvoker(Sub() ProgressBar1.Value = loop1))
				System.Windows.Forms.Application.DoEvents()
				System.Threading.Thread.Sleep(50)
				If m_StopNow Then Exit Try
                Utils.DeleteAID(db, CInt(dr(0)), m_hWnd, True, False)
				loop1 += 1
			Next
		Catch ex As Exception
			Utils.LogError(cMyClass & "DeleteAllAssets", ex, False)
		End Try

		' Reached after success, cancel or a logged error alike, so an error still gives OK unless
		' Cancel was pressed.
		If m_StopNow Then
			DialogResult = System.Windows.Forms.DialogResult.Cancel
		Else
			DialogResult = System.Windows.Forms.DialogResult.OK
		End If
		Invoke(New MethodInvoker(AddressOf Hide))
	End Sub

	Private Sub frmDeleteAllAssets_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		If e.KeyCode = Keys.F1 Then
			Try
				Help.ShowHelp(Me, UserSettings.HelpFileName)
			Catch ex As Exception
				Utils.LogError(cMyClass & "frmDeleteAllAssets_KeyDown", ex, False)
			End Try
		End If
	End Sub


End Class
