Imports System.Xml.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms

' The web-services stand-in (stubs/WebServices) started for a test on a free 127.0.0.1 port, with
' the console's service addresses pointed at it; the machine's demo lock file set aside; and the
' answers a user gives to the dialogs of the registration, update and agent forms.

''' <summary>The stand-in server as a child process with its own store folder; Dispose stops it and restores the addresses.</summary>
Public Class WebServicesServer
    Implements IDisposable

    Private Shared ReadOnly Keys As String() = {"AuditConsole_WebSite", "AuditConsole_RegistrationWS_Registration", "AuditConsole_UpdeateWS_AuditConsoleUpdate"}
    Public ReadOnly Store As String = Path.Combine(Path.GetTempPath(), "auditws" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Saved As New Dictionary(Of String, Object)
    Private m_Server As Process

    Public Sub New()
        For Each key In Keys
            m_Saved(key) = AuditConsole.MySettings.Default(key)
        Next
        Directory.CreateDirectory(Store)
        Dim port As Integer = FreePort()
        Dim exe As String = ServerExe()
        If Not File.Exists(exe) Then Throw New FileNotFoundException("The web services stand-in is not built (dotnet build stubs/WebServices/WebServices.vbproj)", exe)
        Dim listening As New ManualResetEvent(False)
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & port & " """ & Store & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        m_Server = Process.Start(info)
        AddHandler m_Server.OutputDataReceived, Sub(s, e)
                                                    If e.Data IsNot Nothing AndAlso e.Data.Contains("listening") Then listening.Set()
                                                End Sub
        m_Server.BeginOutputReadLine()
        Dim until As Date = Date.Now.AddSeconds(30)
        While Not listening.WaitOne(200) AndAlso Not m_Server.HasExited AndAlso Date.Now < until
        End While
        If Not listening.WaitOne(0) Then
            [Stop]()
            Throw New InvalidOperationException("The web services stand-in did not start")
        End If
        PointAt(port)
    End Sub

    ''' <summary>Points the console's service addresses at this port of 127.0.0.1.</summary>
    Public Shared Sub PointAt(ByVal port As Integer)
        Dim site As String = "http://127.0.0.1:" & port & "/"
        AuditConsole.MySettings.Default("AuditConsole_WebSite") = site
        AuditConsole.MySettings.Default("AuditConsole_RegistrationWS_Registration") = site & "wdsl/registration.asmx"
        AuditConsole.MySettings.Default("AuditConsole_UpdeateWS_AuditConsoleUpdate") = site & "wdsl/auditconsoleupdate.asmx"
    End Sub

    ''' <summary>A port of 127.0.0.1 that nothing listens on.</summary>
    Public Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ''' <summary>The server's build output: beside the tests when the test project builds it, else its own build folder.</summary>
    Private Shared Function ServerExe() As String
        Dim beside As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebServices.exe")
        If File.Exists(beside) Then Return beside
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/WebServices/bin/Debug/WebServices.exe"))
    End Function

    ''' <summary>Makes the server's data file name a release, and puts its setup file where the downloads come from.</summary>
    Public Sub Publish(ByVal version As String, ByVal releaseDate As String, ByVal setup As Byte())
        File.WriteAllText(Path.Combine(Store, "versions.xml"), "<Releases><Release Version=""" & version & """ ReleaseDate=""" & releaseDate & """ /></Releases>")
        Directory.CreateDirectory(Path.Combine(Store, "update"))
        File.WriteAllBytes(Path.Combine(Store, "update", "AuditConsoleSetup_" & version & ".exe"), setup)
    End Sub

    ''' <summary>The first registration the server stores within the time, or Nothing.</summary>
    Public Function WaitForRegistration(ByVal milliseconds As Integer) As XElement
        Dim folder As String = Path.Combine(Store, "registrations")
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do
            If Directory.Exists(folder) Then
                For Each f In Directory.GetFiles(folder, "*.xml")
                    Try
                        Return XElement.Load(f)
                    Catch ex As Exception
                        ' Still being written.
                    End Try
                Next
            End If
            Application.DoEvents()
            Thread.Sleep(50)
        Loop While Date.Now < until
        Return Nothing
    End Function

    Public Sub [Stop]()
        If m_Server Is Nothing Then Return
        If Not m_Server.HasExited Then
            m_Server.Kill()
            m_Server.WaitForExit(10000)
        End If
        m_Server.Dispose()
        m_Server = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
        For Each key In Keys
            AuditConsole.MySettings.Default(key) = m_Saved(key)
        Next
        Try
            Directory.Delete(Store, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' The demo lock file the console keeps in the system folder, taken away for a test as on a
''' machine where the console never ran; Dispose puts back what was there.
''' </summary>
Public Class DemoLockAbsent
    Implements IDisposable

    ' The same path the console's Utils builds for it.
    Public ReadOnly LockFile As String = Environment.SystemDirectory & "\laUtils32.dat"
    Private ReadOnly m_Content As Byte()
    Private ReadOnly m_Written As Date

    Public Sub New()
        If File.Exists(LockFile) Then
            m_Content = File.ReadAllBytes(LockFile)
            m_Written = File.GetLastWriteTime(LockFile)
            File.Delete(LockFile)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If File.Exists(LockFile) Then File.Delete(LockFile)
        If m_Content IsNot Nothing Then
            File.WriteAllBytes(LockFile, m_Content)
            File.SetLastWriteTime(LockFile, m_Written)
        End If
    End Sub
End Class

''' <summary>What a user does in a dialog that opens: the first reply whose form it fits runs on the dialog's own thread.</summary>
Public Class Reply
    Public Fits As Func(Of Form, Boolean)
    Public Act As Action(Of Form)
End Class

Public Module Answers
    ''' <summary>Runs the action while each dialog that opens is answered once by the first reply that fits it; returns how many were answered.</summary>
    Public Function Answer(ByVal action As Action, ParamArray replies As Reply()) As Integer
        Dim answered As New HashSet(Of Form)
        Dim running As Boolean = True
        Dim watcher As New Thread(Sub()
                                      While running
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              If f.Visible AndAlso Not answered.Contains(f) Then
                                                  Dim r As Reply = replies.FirstOrDefault(Function(x) x.Fits(f))
                                                  If r IsNot Nothing Then
                                                      SyncLock answered
                                                          answered.Add(f)
                                                      End SyncLock
                                                      f.BeginInvoke(Sub() r.Act(f))
                                                  End If
                                              End If
                                          Next
                                          Thread.Sleep(100)
                                      End While
                                  End Sub)
        watcher.IsBackground = True
        watcher.Start()
        Try
            action()
        Finally
            running = False
            watcher.Join()
        End Try
        Return answered.Count
    End Function

    ''' <summary>The user's work in a dialog of type T, once it is ready for it (shown, or as ready says).</summary>
    Public Function [With](Of T As Form)(ByVal act As Action(Of T), Optional ByVal ready As Func(Of T, Boolean) = Nothing) As Reply
        Return New Reply With {.Fits = Function(f) TypeOf f Is T AndAlso (ready Is Nothing OrElse ready(DirectCast(f, T))),
                               .Act = Sub(f) act(DirectCast(f, T))}
    End Function

    ''' <summary>A dialog of type T closed with this result, as its OK or Cancel button does.</summary>
    Public Function Closing(Of T As Form)(Optional ByVal result As DialogResult = DialogResult.OK) As Reply
        Return [With](Of T)(Sub(f) f.DialogResult = result)
    End Function

    ''' <summary>An open or save file dialog answered with this file: its name typed in and the Open or Save button pressed.</summary>
    Public Function ChoosingFile(ByVal fileName As String) As Reply
        Return New Reply With {
            .Fits = Function(f) f.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm",
            .Act = Sub(f)
                       Dim all As List(Of Control) = Descendants(f)
                       all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                       all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
                   End Sub}
    End Function

    ''' <summary>Text typed into a cell of a grid, as the user types it.</summary>
    Public Sub TypeInCell(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal row As Integer, ByVal column As Integer, ByVal text As String)
        grid.ActiveCell = grid.Rows(row).Cells(column)
        grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
        Dim view As DataGridView = Descendants(grid).OfType(Of DataGridView)().First(Function(v) v.IsCurrentCellInEditMode)
        view.EditingControl.Text = text
    End Sub

    ''' <summary>A click on a cell of a grid, as the user clicks it (xdotool), run until the grid has taken the click.</summary>
    Public Sub ClickCell(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal row As Integer, ByVal column As Integer)
        Dim view As DataGridView = Descendants(grid).OfType(Of DataGridView)().First()
        Dim cell As Drawing.Rectangle = view.GetCellDisplayRectangle(column, row, False)
        Dim at As Drawing.Point = view.PointToScreen(New Drawing.Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2))
        Dim up As Boolean = False
        Dim handler As MouseEventHandler = Sub(s, e) up = True
        AddHandler grid.MouseUp, handler
        ConsoleProcess.XDoTool("mousemove " & at.X & " " & at.Y & " click 1")
        PumpUntil(Function() up, 10000)
        RemoveHandler grid.MouseUp, handler
    End Sub

    Public Function Descendants(ByVal parent As Control) As List(Of Control)
        Dim all As New List(Of Control)
        For Each child As Control In parent.Controls
            all.Add(child)
            all.AddRange(Descendants(child))
        Next
        Return all
    End Function

    ''' <summary>Runs the window messages until the condition holds or the time is up.</summary>
    Public Function PumpUntil(ByVal done As Func(Of Boolean), ByVal milliseconds As Integer) As Boolean
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        While Not done()
            If Date.Now > until Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return True
    End Function
End Module
