Imports System.Threading
Imports System.Windows.Forms

' Answers the modal dialogs the console shows during a test, the way a user would close them.
Public Module Dialogs
    ''' <summary>Closes every form of type T that opens within the given time, and returns how many it closed.</summary>
    Public Function CloseEach(Of T As Form)(ByVal action As Action, Optional ByVal result As DialogResult = DialogResult.OK) As Integer
        Dim closed As Integer = 0
        Dim running As Boolean = True
        Dim watcher As New Thread(Sub()
                                      While running
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              If TypeOf f Is T AndAlso f.Visible AndAlso f.Tag IsNot "closed" Then
                                                  f.Tag = "closed"
                                                  Interlocked.Increment(closed)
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
End Module
