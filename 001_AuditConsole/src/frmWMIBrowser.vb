Imports System.Management
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win

''' <summary>
''' Loading connects to the local ROOT\CIMV2 namespace and fills the tree with its Win32 classes.
''' Login lets the user pick another source, rebuilds the tree and empties the grid. Selecting a
''' class node runs a query dialog against the current scope and binds what it returns to the grid.
''' m_ManagementScope and m_WMIPath are shared by every method and must always point at the same
''' machine and namespace.
''' </summary>
Public Class frmWMIBrowser
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix for trace lines and error-log entries, so each names the method it came from.
    ''' </summary>
    Private Const cMyClass As String = "frmWMIBrowser."

    ' This is the root node of the tree.
    Private m_rootNode As UltraTreeNode

    ''' <summary>
    ''' Empty strings mean the local machine and the current user's credentials.
    ''' </summary>
    Private m_SystemName As String = ""
    Private m_UserName As String = ""
    Private m_Password As String = ""
    Private m_ManagementScope As ManagementScope
    ''' <summary>
    ''' RefreshTree builds its class path from this, so it must match m_ManagementScope.
    ''' </summary>
    Private m_WMIPath As String

    Private Sub frmWMIBrowser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            UltraTree1.Override.ActiveNodeAppearance.BackColor = SystemColors.Highlight
            UltraTree1.Override.ActiveNodeAppearance.ForeColor = Color.White

            ' Rows and alternate rows get different backgrounds, and clicking a header sorts by
            ' that single column.
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = Color.FromArgb(-1969949)
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = Color.FromArgb(-1)
            UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
            ' The grid only shows query results and cannot be edited.
            UltraGrid1.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False

            ' Use local system by default
            m_WMIPath = "\ROOT\CIMV2"
            Trace.WriteLine(cMyClass & "frmWMIBrowser_Load Using local system name")
            ' A scope with no connection options uses the current user's credentials.
            m_ManagementScope = New ManagementScope(m_WMIPath)
            ' RefreshTree also writes the status line.
            RefreshTree()

        Catch ex As Exception
            LogError(cMyClass & "frmWMIBrowser_Load", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loops until a connection succeeds or the user cancels. Canceling drops the stored login and
    ''' returns to the local machine.
    ''' </summary>
    Private Sub ChangeWMISource()
        Dim frm As frmSelectSystem = Nothing
        Dim options As ConnectionOptions
        Try
            frm = New frmSelectSystem

            UltraTree1.SelectedNodes.Clear()

            ' Prefills the dialog with the last values, so a failed attempt keeps what the user
            ' typed.
            frm.txtUserID.Text = m_UserName
            frm.txtPassword.Text = m_Password
            frm.txtSystemName.Text = m_SystemName

            While True
                frm.ShowDialog()

                ' Any result other than OK counts as a cancel, including closing the dialog.
                If frm.DialogResult <> DialogResult.OK Then
                    ' They did not change the system or do the login
                    ' Remove the last login and revert to the default
                    Trace.WriteLine(cMyClass & "ChangeWMISource Cancel to Logon")
                    m_WMIPath = "\ROOT\CIMV2"
                    m_UserName = ""
                    m_Password = ""
                    m_SystemName = ""
                    Trace.WriteLine(cMyClass & "ChangeWMISource Using local system name")
                    m_ManagementScope = New ManagementScope(m_WMIPath)

                    ' Refresh the tree
                    RefreshTree()
                    Exit Sub
                End If

                m_UserName = frm.txtUserID.Text
                m_Password = frm.txtPassword.Text
                m_SystemName = frm.txtSystemName.Text

                m_WMIPath = "\ROOT\CIMV2"
                If Not m_SystemName Is Nothing AndAlso m_SystemName.Length > 0 Then
                    ' Connect to a different system. If no user is specified, then the
                    ' user's credentials will be used to connect to the other machine
                    Trace.WriteLine(cMyClass & "ChangeWMISource User Name '" & m_UserName & "'")

                    ' Leading backslashes are stripped before the comparison, so "\\PC1" becomes
                    ' "PC1". If that equals the machine name, ignoring case, a plain local scope is
                    ' used, because WMI rejects explicit credentials on local connections.
                    If String.Compare(m_SystemName.TrimStart(New Char() {"\"c}), System.Environment.MachineName, True) = 0 Then
                        Trace.WriteLine(cMyClass & "ChangeWMISource Local System")
                        m_ManagementScope = New ManagementScope(m_WMIPath)
                    Else
                        ' Add connection options
                        options = New ConnectionOptions()
                        options.Impersonation = ImpersonationLevel.Impersonate
                        options.EnablePrivileges = True
                        ' An empty user name or password is left unset, so the caller's own
                        ' credentials are used on the remote machine.
                        If m_UserName.Length > 0 Then options.Username = m_UserName
                        If m_Password.Length > 0 Then options.Password = m_Password

                        ' For example, system "PC1" gives "\\PC1\ROOT\CIMV2".
                        m_WMIPath = "\\" & m_SystemName.TrimStart(New Char() {"\"c}) & "\ROOT\CIMV2"
                        m_ManagementScope = New ManagementScope(m_WMIPath, options)
                    End If
                Else
                    ' Use local system by default
                    Trace.WriteLine(cMyClass & "ChangeWMISource Using local system name")
                    m_ManagementScope = New ManagementScope(m_WMIPath)
                End If

                ' Attempt to connect the management scope so we can see if the WMI connection
                ' can be made.
                Try
                    ' Connect throws if the machine cannot be reached or the login fails. On
                    ' success the new scope stays in place and the method returns.
                    m_ManagementScope.Connect()
                    Exit Sub
                Catch ex As Exception
                    Dim frmMsg As frmShowMessage
                    frmMsg = New frmShowMessage
                    frmMsg.Text = Name
                    frmMsg.Message = ex.Message
                    ' After the error is shown, the loop reopens the login dialog with the values
                    ' just entered.
                    frmMsg.ShowDialog(ConsoleWindow_hWnd)
                End Try
            End While

        Catch ex As Exception
            LogError(cMyClass & "ChangeWMISource", ex, False)
        Finally
            If Not frm Is Nothing Then frm.Dispose()
        End Try
    End Sub

    Private Sub UpdateStatus()
        Dim systemName As String

        systemName = m_SystemName
        If systemName Is Nothing OrElse systemName.Length = 0 Then
            systemName = "(local)"
        End If
        ' With no system and no user, this reads "System: (local) user name: ".
        txtStatus.Text = "System: " & systemName & " user name: " & m_UserName
    End Sub

    ' Refresh the tree control
    Private Sub RefreshTree()
        Dim strName As String
        Dim mgmtClass As ManagementClass = Nothing
        Dim subclasses As ManagementObjectCollection = Nothing
        Dim mgmtObj As ManagementObject
        Dim options As EnumerationOptions
        Dim classList As ArrayList
        Dim i As Integer
        Dim newNode As UltraTreeNode
        Dim val As Object
        Dim wmiClass As String

        Try

            ' The path names only the namespace and no class, so GetSubclasses with EnumerateDeep
            ' returns every class in the namespace at any depth.
            mgmtClass = New ManagementClass(m_ManagementScope, New ManagementPath(m_WMIPath), Nothing)
            options = New EnumerationOptions
            classList = New ArrayList

            UltraTree1.SelectedNodes.Clear()

            UltraTree1.Nodes.Clear()
            options.EnumerateDeep = True
            ' The root gets key "0" and each class node gets "0." plus its index, which keeps all
            ' keys unique.
            m_rootNode = UltraTree1.Nodes.Add("0", "Root")

            subclasses = mgmtClass.GetSubclasses(options)
            For Each mgmtObj In subclasses
                val = mgmtObj.Item("__Class")
                If Not val Is Nothing Then
                    strName = CStr(val)
                    ' ToUpper makes the prefix test case-insensitive, so "win32_Process" also
                    ' matches.
                    If strName.ToUpper.StartsWith("WIN32_") Then
                        classList.Add(strName)
                    End If
                End If
            Next
            ' Sorting the names first puts the tree nodes in alphabetical order.
            classList.Sort()

            For i = 0 To classList.Count - 1
                wmiClass = CStr(classList.Item(i))
                newNode = m_rootNode.Nodes.Add("0." & i, wmiClass)
                ' Only class nodes carry a Tag. The root has none, so selecting the root runs no
                ' query.
                newNode.Tag = wmiClass
            Next

            UltraTree1.ExpandAll(Infragistics.Win.UltraWinTree.ExpandAllType.Always)

            UpdateStatus()


        Catch ex As Exception
            LogError(cMyClass & "RefreshTree", ex, False)
        Finally
            If Not subclasses Is Nothing Then subclasses.Dispose()
            If Not mgmtClass Is Nothing Then mgmtClass.Dispose()
        End Try
    End Sub

    ' The user selected the Close button
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        ' Hiding the form does not dispose it, so its connection fields keep their values if the
        ' form is shown again.
        Me.Hide()
    End Sub

    Private Sub UltraTree1_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles UltraTree1.AfterSelect
        Dim val As Object
        Dim wmiClass As String
        Dim frm As frmWMIQueryRunning

        Try

            ' Both guards are needed because AfterSelect also fires when the selection is cleared.
            If UltraTree1.SelectedNodes.Count = 0 Then Exit Sub
            If UltraTree1.ActiveNode Is Nothing Then Exit Sub

            val = UltraTree1.ActiveNode.Tag
            If val Is Nothing Then Exit Sub
            wmiClass = CStr(val)

            ' Retrieve the records for the selected WMI class
            frm = New frmWMIQueryRunning
            frm.WMIClass = wmiClass
            frm.WMIManagementScope = m_ManagementScope
            frm.lblMessage.Text = "Query running " & wmiClass
            ' The query runs inside the modal dialog. Its output is read only after the dialog
            ' closes.
            frm.ShowDialog()
            ' Binding the new output replaces the rows of the previously selected class.
            UltraGrid1.DataSource = frm.WMIQueryOutput

        Catch ex As Exception
            LogError(cMyClass & "UltraTree1_AfterSelect", ex, False)
        End Try
    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        ChangeWMISource()
        ' The tree is rebuilt from whatever scope ChangeWMISource left in place. The grid is
        ' emptied because its rows came from the previous source.
        RefreshTree()
        UltraGrid1.DataSource = New DataTable
    End Sub

End Class
