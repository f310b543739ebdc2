Imports System.IO

''' <summary>
''' Trace listener that writes trace text into one file opened by OpenLogFile. Every write is
''' silently dropped while no file is open. Plain Write/WriteLine pass unless the switch is Off. The
''' category overloads are filtered by CheckSwitchLevel.
''' </summary>
Public Class LogMsgTraceListener
    Inherits System.Diagnostics.TraceListener

#Region "TraceSwitch Level"

    Private mLogFileName As String
    Private mFile As StreamWriter
    ''' <summary>
    ''' The switch is named "LogMsg". The constructor sets its level to Error, so after construction
    ''' only the TraceLevel property changes it.
    ''' </summary>
    Private mTraceSwitch As TraceSwitch = New TraceSwitch("LogMsg", "LogMsg trace control")

    Public Sub New()
        mTraceSwitch.Level = TraceLevel.Error

    End Sub

    ''' <summary>
    ''' Flushes and closes any current file, rotates the existing file at Name, then starts an empty
    ''' one. On failure it shows a message box, leaves mLogFileName empty and returns False.
    ''' </summary>
    Public Function OpenLogFile(ByVal Name As String) As Boolean

        Dim success As Boolean = False
        Try
            If Not mFile Is Nothing Then
                mFile.Flush()
                mFile.Close()
            End If
            mLogFileName = ""
            If File.Exists(Name) Then
                ' The extension test ignores case. For Name "C:\trace.Log", extension is ".Log",
                ' basename is "C:\trace" and backup is "C:\trace_OLD.Log". Any other extension is
                ' deleted rather than kept.
                If Name.ToUpper.EndsWith(".TXT") Or _
                Name.ToUpper.EndsWith(".LOG") Then
                    Dim extension As String = Name.Substring(Name.Length - 4)
                    Dim basename As String = Name.Substring(0, Name.Length - 4)
                    Dim backup As String = basename & "_OLD" & extension
                    ' File.Delete does not throw when the backup is absent, so only one previous
                    ' generation is ever kept.
                    File.Delete(backup)
                    File.Move(Name, backup)
                Else
                    File.Delete(Name)
                End If
            End If

            ' mLogFileName is set only after the new file exists, so it stays empty whenever the
            ' open fails.
            mFile = File.CreateText(Name)
            mLogFileName = Name
            success = True
        Catch ex As Exception
            MsgBox("OpenLogFile: '" & Name & "' error " & ex.Message)
        End Try
        Return success
    End Function

    Public Property TraceLevel() As TraceLevel
        Get
            Return mTraceSwitch.Level
        End Get
        Set(ByVal Value As TraceLevel)
            mTraceSwitch.Level = Value
        End Set
    End Property

#End Region

#Region "Overridden Write & WriteLine Methods"

    ''' <summary>
    ''' Writes without the timestamp prefix and without flushing. Exceptions are swallowed so
    ''' tracing never throws into the caller.
    ''' </summary>
    Public Overloads Overrides Sub Write(ByVal message As String)
        If mFile Is Nothing Then Exit Sub
        If mTraceSwitch.Level = TraceLevel.Off Then Exit Sub
        Try
            mFile.Write(message.ToCharArray, 0, message.Length)
        Catch ex As Exception
        End Try
    End Sub

    Public Overloads Overrides Sub Write(ByVal message As String, ByVal category As String)
        If mFile Is Nothing Then Exit Sub
        If CheckSwitchLevel(category) Then
            Try
                mFile.Write(message.ToCharArray, 0, message.Length)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Overloads Overrides Sub WriteLine(ByVal message As String)
        If mFile Is Nothing Then Exit Sub
        If mTraceSwitch.Level = TraceLevel.Off Then Exit Sub
        WriteLineToFile(message, "")
    End Sub

    Public Overloads Overrides Sub WriteLine(ByVal message As String, ByVal category As String)
        If mFile Is Nothing Then Exit Sub
        If CheckSwitchLevel(category) Then
            WriteLineToFile(message, category)
        End If
    End Sub

#End Region

#Region "Local Methods"

    ''' <summary>
    ''' Category letters are case-insensitive. With the level at Warning, "w" passes, "I" is
    ''' refused, and any other category, including an empty one, passes. When the switch is Off,
    ''' everything is refused.
    ''' </summary>
    Private Function CheckSwitchLevel(ByVal category As String) As Boolean
        ' The category determins if the TraceLine should be logged, based on the
        ' SwitchLevel.
        '
        ' Assume all categories are considered errors regardless
        ' To log all messages, set TraceSwitch level to Verbose
        Dim allowed As Boolean = False

        If mTraceSwitch.Level <> TraceLevel.Off Then
            Select Case category.ToUpper()
                Case "E"
                    allowed = mTraceSwitch.TraceError
                Case "W"
                    allowed = mTraceSwitch.TraceWarning
                Case "I"
                    allowed = mTraceSwitch.TraceInfo
                Case "V"
                    allowed = mTraceSwitch.TraceVerbose
                Case Else
                    allowed = True
            End Select
        End If

        Return allowed
    End Function

    ''' <summary>
    ''' Builds "(pid.tid)MM/dd HH:mm:ss category message". The ")" in the format string is a
    ''' literal, so it closes the bracket opened before the process ID.
    ''' </summary>
    Private Function WriteLineToFile(ByVal message As String, ByVal category As String) As Boolean
        ' Prefix the trace message with the process and thread ID
        ' and the current date and time.
        Dim myProcess As System.Diagnostics.Process = _
            System.Diagnostics.Process.GetCurrentProcess()
        Dim timeNow As DateTime = DateTime.Now
        ' The thread's hash code serves as its ID; Format "000" pads it, so 7 becomes "007".
        Dim threadID As Integer = System.Threading.Thread.CurrentThread.GetHashCode()
        Dim output As String = "(" & myProcess.Id & "." & Format(threadID, "000") _
            & timeNow.ToString(")MM/dd HH:mm:ss ") _
            & category & " " _
            & message
        Try
            ' Waits up to 1000 ms for the writer's lock; if it isn't obtained, the line is still
            ' written without the lock. Each line is flushed so the file is current after every
            ' call.
            If System.Threading.Monitor.TryEnter(mFile, 1000) Then
                Try
                    mFile.WriteLine(output.ToCharArray, 0, output.Length)
                    mFile.Flush()
                Finally
                    System.Threading.Monitor.Exit(mFile)
                End Try
            Else
                mFile.WriteLine(output.ToCharArray, 0, output.Length)
                mFile.Flush()
            End If
        Catch ex As Exception
        End Try
    End Function

#End Region


End Class
