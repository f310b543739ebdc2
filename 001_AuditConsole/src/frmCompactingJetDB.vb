Public Class frmCompactingJetDB

    Private Const cMyClass As String = "frmCompactingJetDB."

    ''' <summary>
    ''' Stops the looping animation and leaves the bar full, so it ends at 100 and not mid-cycle.
    ''' Any error is logged and not rethrown.
    ''' </summary>
    Public Sub ShowDone()
        Trace.WriteLine("frmCompactingJetDB.ShowDone")
        Try
            Timer1.Enabled = False
            UltraProgressBar1.Value = 100
        Catch ex As Exception
            Dim origin As String = cMyClass & "ShowDone"

            Utils.LogError(origin, ex, False)
        End Try
    End Sub
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Shared with Timer1_Tick. It holds the bar position, 0 to 99.
    ''' </summary>
    Private m_Count As Integer = 0

    ''' <summary>
    ''' The timer is enabled from construction, and each tick moves the bar one step. After 99, the
    ''' counter wraps to 0, so the bar loops as an activity indicator and does not measure real
    ''' progress.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        m_Count += 1
        If m_Count >= 100 Then m_Count = 0
        UltraProgressBar1.Value = m_Count
    End Sub

    Private Sub frmCompactingJetDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' This range is 0..100, which matches the tick wrap and the final 100 set by ShowDone.
            UltraProgressBar1.Maximum = 100
            UltraProgressBar1.Minimum = 0

        Catch ex As Exception
            Trace.WriteLine("frmCompactingJetDB.frmCompactingJetDB_Load Err " & ex.Message)
        End Try

    End Sub
End Class
