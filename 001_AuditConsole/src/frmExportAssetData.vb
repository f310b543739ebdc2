Option Explicit On 

Imports System.Threading
Imports System.IO

Partial Public Class frmExportAssetData
    Private Const cMyClass As String = "frmExportAssetData."

    ''' <summary>
    ''' Must be set by the caller before the form is shown; WorkerThread ends the dialog with Abort
    ''' when it is Nothing.
    ''' </summary>
    Public db As DBAccess

    ''' <summary>
    ''' Replaced by a new instance for every asset, and WithEvents moves the StatChanged handler to
    ''' each one, so the progress bar only tracks the asset currently being exported.
    ''' </summary>
    Private WithEvents m_AssetToXML As AssetToXML
    Private m_WorkerThread As Thread
    ''' <summary>
    ''' Set on the UI thread by Cancel and checked by the worker only at the start of each asset, so
    ''' the asset in progress is always finished and written before the loop stops.
    ''' </summary>
    Private m_Abort As Boolean = False

    Private m_ExportPath As String
    ''' <summary>
    ''' m_AID, m_AssetID and m_AssetType hold the current row so AssetExportComplete can log which
    ''' asset it is reporting on.
    ''' </summary>
    Private m_AID As Integer
    Private m_AssetID As String
    Private m_AssetType As String

    Public Property ExportPath() As String
        Get
            ExportPath = m_ExportPath
        End Get
        Set(ByVal Value As String)
            m_ExportPath = Value
        End Set
    End Property

    Private Sub frmExportAssetData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Trace.WriteLine("frmExportAssetData.frmExportAssetData_Load")
            ' The export runs on its own thread so the form keeps painting and Cancel stays
            ' clickable while assets are processed.
            m_WorkerThread = New Thread(AddressOf WorkerThread)
            m_WorkerThread.Name = "Export DataBase to INV"
            m_WorkerThread.Priority = ThreadPriority.BelowNormal ' not high. As we have a background progress bar updater
            m_WorkerThread.Start()
        Catch ex As Exception
            Utils.LogError("frmExportAssetData.frmExportAssetData_Load", ex, False)
            DialogResult = Windows.Forms.DialogResult.Abort
            Me.Hide()
        End Try
    End Sub

    ''' <summary>
    ''' Reads every asset, generates its data into memory, compresses it and writes one file per
    ''' asset. DialogResult ends as OK when the loop finishes without cancel, and Abort on cancel,
    ''' missing inputs or any exception. A failure reported by AssetToXML for one asset is traced
    ''' and skipped, and the loop carries on.
    ''' </summary>
    Private Sub WorkerThread()
        ' Lets this thread set DialogResult directly.
        CheckForIllegalCrossThreadCalls = False
        Try

            If db Is Nothing Then
                Trace.WriteLine("frmExportAssetData.WorkerThread db not set !")
                DialogResult = Windows.Forms.DialogResult.Abort
                Me.Invoke(New MethodInvoker(AddressOf Hide))
                Exit Try
            End If
            If m_ExportPath Is Nothing OrElse m_ExportPath.Length = 0 Then
                Trace.WriteLine("frmExportAssetData.WorkerThread ExportPath not set !")
                DialogResult = Windows.Forms.DialogResult.Abort
                Me.Invoke(New MethodInvoker(AddressOf Hide))
                Exit Try
            End If

            ' get list of id's to export
            Dim sSQL As String
            Dim dr As DataRow
            Dim dt As DataTable

            ' The ORDER BY fixes the export order and so the numbering shown in lblStatus.
            sSQL = "SELECT AssetID, AssetType, AID FROM Asset ORDER BY AssetType, AssetID"
            dt = New DataTable
            db.FillDataTable(sSQL, dt)

            Dim numDone As Integer = 0
            ' With no rows the loop is skipped, no files are written and the result is OK.
            For Each dr In dt.Rows

                ' check for abort 
                If m_Abort Then
                    Trace.WriteLine("frmExportAssetData.WorkerThread Abort requested")
                    DialogResult = Windows.Forms.DialogResult.Abort
                    Exit For
                End If

                ' display asset currently being exported
                m_AssetID = CStr(dr(0))
                m_AssetType = CStr(dr(1))
                m_AID = CInt(dr(2))
                ' With three rows the first asset shows "1 of 3" and the last "3 of 3". The labels are
                ' set on the UI thread: under Mono a control drawn from this thread corrupts the display.
                Dim Status As String = (numDone + 1).ToString & " of " & dt.Rows.Count.ToString
                Me.Invoke(New MethodInvoker(Sub()
                                                lblAssetInProgress.Text = m_AssetID
                                                lblStatus.Text = Status
                                            End Sub))

                ' do AID into memory string
                Dim mstream As New MemoryStream
                m_AssetToXML = New AssetToXML(db, m_AID, mstream, AddressOf AssetExportComplete)
                m_AssetToXML.GenerateAgentData()
                ' An empty Status means success; any other text means no file is written for this
                ' asset.
                If m_AssetToXML.Status = "" Then
                    ' compress data we just generated
                    Dim lzwCodec As New LZW.Codec
                    Dim mComp As MemoryStream
                    ' Rewinds the buffer that GenerateAgentData wrote so the codec reads it from
                    ' the first byte.
                    mstream.Seek(0, SeekOrigin.Begin)
                    mComp = lzwCodec.CompressMemoryStream(mstream)
                    ' copy compressed memory stream to file
                    Dim sFile As String
                    Dim oFile As FileStream
                    ' A backslash in the AssetID would create a subfolder, so it becomes an
                    ' underscore: AssetID "SITE\PC01" gives "<ExportPath>\SITE_PC01.inv".
                    ' File.Create overwrites an existing file, so two assets with the same name
                    ' leave only the later one.
                    sFile = m_ExportPath & "\" & m_AssetID.Replace("\", "_") & ".inv"
                    Trace.WriteLine("frmExportAssetData.WorkerThread creating " & sFile)
                    oFile = File.Create(sFile)
                    mComp.WriteTo(oFile)
                    mComp.Close()
                    oFile.Close()
                Else
                    Trace.WriteLine("frmExportAssetData.WorkerThread Err from AssetToXML: " & m_AssetToXML.Status)
                End If
                ' Counts failed assets too, so the "n of total" label still advances past them.
                numDone += 1
            Next dr

            ' On cancel the loop has already set Abort, so OK is not written over it.
            If Not m_Abort Then
                DialogResult = Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
            Utils.LogError("frmExportAssetData.WorkerThread", ex, False)
            DialogResult = Windows.Forms.DialogResult.Abort
        End Try
        ' hide dialog, on the UI thread: Mono's Hide from this thread waits forever for the window's unmap
        Me.Invoke(New MethodInvoker(AddressOf Hide))
        Trace.WriteLine("frmExportAssetData.WorkerThread thread shutting down")
    End Sub

    ''' <summary>
    ''' Completion callback passed to AssetToXML; it only traces the outcome, and the file writing
    ''' happens back in WorkerThread.
    ''' </summary>
    Private Sub AssetExportComplete(ByVal Status As String)
        Try
            If Status <> "" Then
                Trace.WriteLine("frmExportAssetData.AssetExportComplete AID " & m_AID & " Err " & Status)
            Else
                Trace.WriteLine("frmExportAssetData.AssetExportComplete AID " & m_AID & " OK")
            End If
        Catch ex As Exception
            Utils.LogError("frmExportAssetData.AssetExportComplete", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Disabling the button stops repeat clicks while the worker finishes the current asset.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmExportAssetData.btnCancel_Click")
        ' disable cancel button
        btnCancel.Enabled = False
        m_Abort = True
    End Sub

    Private Sub m_AssetToXML_StatChanged(ByVal sender As Object, ByVal e As AssetToXMLEventArgs) Handles m_AssetToXML.StatChanged
        Try
            ' Raised on the export thread: the bar is set on the UI thread, as the labels are.
            If Me.InvokeRequired Then
                Me.Invoke(New AssetToXMLEventHandler(AddressOf m_AssetToXML_StatChanged), New Object() {sender, e})
                Exit Sub
            End If
            ' Maximum is set before Value so the new value fits: if the old Maximum was 100 and
            ' the event is 150 of 200, setting Value first would be out of range.
            UltraProgressBar1.Maximum = e.MaxProgress
            UltraProgressBar1.Value = e.Progress
        Catch ex As Exception
            Utils.LogError("frmExportAssetData.m_AssetToXML_StatChanged", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on in the designer, so F1 reaches the form even when a control has focus.
    ''' </summary>
    Private Sub frmExportAssetData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' called when a key is pressed
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Utils.LogError("frmExportAssetData.frmExportAssetData_KeyDown", ex, False)
            End Try
        End If
    End Sub

End Class
