Imports System.Threading
Imports System.Windows.Forms

<Assembly: DialogWatchdog>

' Answers the modal dialogs the console shows during a test, the way a user would close them.
Public Module Dialogs
    ''' <summary>Closes every form of type T that opens within the given time, and returns how many it closed.</summary>
    Public Function CloseEach(Of T As Form)(ByVal action As Action, Optional ByVal result As DialogResult = DialogResult.OK) As Integer
        Dim closed As Integer = 0
        Dim running As Boolean = True
        ' A form still shown five seconds after its answer (the answer came before its modal loop took it) is answered again.
        Dim answeredAt As New Dictionary(Of Form, Date)
        Dim watcher As New Thread(Sub()
                                      While running
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              If TypeOf f Is T AndAlso f.Visible AndAlso (f.Tag IsNot "closed" OrElse (answeredAt.ContainsKey(f) AndAlso Date.Now > answeredAt(f).AddSeconds(5))) Then
                                                  If f.Tag IsNot "closed" Then Interlocked.Increment(closed)
                                                  f.Tag = "closed"
                                                  answeredAt(f) = Date.Now
                                                  f.BeginInvoke(Sub() f.DialogResult = result)
                                              End If
                                          Next
                                          Thread.Sleep(50)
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
        Return closed
    End Function

    ''' <summary>Cancels every open modal dialog, newest first, and returns their type names.</summary>
    Public Function CancelOpenDialogs() As String()
        Dim open As Form() = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).Reverse().ToArray()
        For Each f As Form In open
            f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))
        Next
        Return open.Select(Function(f) f.GetType().Name).ToArray()
    End Function
End Module

''' <summary>
''' Ends a test that waits on a dialog no one answers: once a test has run four minutes, each modal
''' dialog still open is cancelled (every half minute), so that the test fails instead of hanging the run.
''' </summary>
Public NotInheritable Class DialogWatchdogAttribute
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    Private m_Timer As Threading.Timer

    Public Overrides Sub Before(ByVal methodUnderTest As Reflection.MethodInfo)
        m_Timer = New Threading.Timer(Sub() CancelFor(methodUnderTest.Name), Nothing, TimeSpan.FromMinutes(4), TimeSpan.FromSeconds(30))
    End Sub

    Public Overrides Sub After(ByVal methodUnderTest As Reflection.MethodInfo)
        m_Timer.Dispose()
    End Sub

    Private Shared Sub CancelFor(ByVal test As String)
        Try
            For Each name As String In Dialogs.CancelOpenDialogs()
                Console.WriteLine("{0}: {1} still open after four minutes, cancelled", test, name)
            Next
        Catch ex As InvalidOperationException
            ' The open forms changed while they were read: tried again at the next tick.
        End Try
    End Sub
End Class
