Imports System.Windows.Forms

' The main window as the console shows it: its menus reach the console's commands.
Public Class MainWindowTests
    <Fact>
    Public Sub MenuClickReachesTheCommandOfTheToolsKey()
        TestDatabase.NewJetDatabase()
        AuditConsole.UserSettings.FirstTimeAppRun = False
        AuditConsole.UserSettings.SelfAuditNetworkScan = False
        Dim main As New AuditConsole.frmMain
        Dim aboutFromMenu As Integer
        Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(
            Sub()
                ' The start-up work, which shows the demo's About once, runs first.
                ShowPastTheAbout(main)
                aboutFromMenu = Dialogs.CloseEach(Of AuditConsole.frmAbout)(Sub()
                                                                                MenuItem(main, "ID_About").PerformClick()
                                                                                Pump(1000)
                                                                            End Sub)
                main.Close()
            End Sub)

        Assert.Equal(1, aboutFromMenu)
    End Sub

    ''' <summary>Shows the main window and runs its messages until its start-up work has shown the demo's About once
    ''' (closed as a user would), or a minute has passed; then three seconds more, for the tree it builds after.</summary>
    Friend Shared Sub ShowPastTheAbout(ByVal main As Form)
        Dim until As Date = Date.Now.AddSeconds(60)
        While Dialogs.CloseEach(Of AuditConsole.frmAbout)(Sub()
                                                              main.Show()
                                                              Pump(500)
                                                          End Sub) = 0 AndAlso Date.Now < until
        End While
        Pump(3000)
    End Sub

    ''' <summary>Runs the window's messages for a while, as the console's message loop would, Idle included (Mono's
    ''' DoEvents does not raise it; the main window's start-up work runs on it).</summary>
    Friend Shared Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        While Date.Now < until
            Application.DoEvents()
            Application.RaiseIdle(EventArgs.Empty)
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>The menu entry that shows the tool with this key.</summary>
    Friend Shared Function MenuItem(ByVal form As Control, ByVal key As String) As ToolStripItem
        For Each strip As ToolStrip In AllControls(form).OfType(Of ToolStrip)()
            Dim found As ToolStripItem = FindItem(strip.Items, key)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Function FindItem(ByVal items As ToolStripItemCollection, ByVal key As String) As ToolStripItem
        For Each item As ToolStripItem In items
            If item.Name = key AndAlso TypeOf item Is ToolStripMenuItem Then Return item
            If TypeOf item Is ToolStripDropDownItem Then
                Dim found As ToolStripItem = FindItem(DirectCast(item, ToolStripDropDownItem).DropDownItems, key)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Dim all As New List(Of Control) From {parent}
        For Each child As Control In parent.Controls
            all.AddRange(AllControls(child))
        Next
        Return all
    End Function
End Class
