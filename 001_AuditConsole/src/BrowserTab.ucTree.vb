' Builds tree branches for user groups. A root lists every group from the UserGroups table. Each
' group node shows its title from the database and holds a computer-records child and a reports
' child. The reports child mirrors .sql files found under a standard folder and a per-user folder.
' Each node keeps the DBAccess handed down from its parent, and each Load clears and rebuilds its
' children. Keys embed the group ID (Grp{id}...), so the same file or folder can appear under
' several groups without clashing.
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Shared
Imports System.IO
Imports System.Data.OleDb
Imports Infragistics.Win.Misc


''' <summary>
''' Reports branch for one group; m_GroupID, set in the constructor, is stamped into every child's
''' Key and GroupID, so children are built only after construction.
''' </summary>
Public Class NodeGroupReports
    Inherits UltraTreeGroupNode

    Private m_Db As DBAccess

    Public Sub Refresh()
        Call Load()
    End Sub

    ''' <summary>
    ''' Recursively mirrors a folder, adding matching files first and then every subdirectory, which
    ''' is recursed into even if it holds no matching files. FilePath must exist, since
    ''' Directory.GetFiles and GetDirectories throw otherwise and nothing here catches it.
    ''' </summary>
    Private Sub CreateSQLTree(ByRef rootNode As UltraTreeGroupNode, ByVal FilePath As String, ByVal FileExtension As String)
        Dim groupNode As UltraTreeGroupNode
        Dim files() As String = Directory.GetFiles(FilePath)

        'Add all files
        Dim filename As String
        For Each filename In files
            ' Both sides are upper-cased, so "Daily.SQL" matches ".sql".
            If filename.ToUpper.EndsWith(FileExtension.ToUpper) Then
                groupNode = New UltraTreeGroupNode
                ' Tag is "q" plus the full path for a file and "Q" plus the full path for a
                ' folder, which lets handlers tell them apart; the full path also keeps the Key
                ' unique within the group.
                groupNode.Tag = "q" & filename
                groupNode.Text = System.IO.Path.GetFileNameWithoutExtension(filename)
                groupNode.Key = String.Format("Grp{0}q{1}", m_GroupID, filename)
                groupNode.GroupID = m_GroupID
                rootNode.Nodes.Add(groupNode)
            End If
        Next

        'Add all subdirectories
        files = System.IO.Directory.GetDirectories(FilePath)
        For Each filename In files
            groupNode = New UltraTreeGroupNode
            groupNode.Tag = "Q" & filename
            groupNode.Text = System.IO.Path.GetFileName(filename)
            groupNode.Key = String.Format("Grp{0}Q{1}", m_GroupID, filename)
            groupNode.GroupID = m_GroupID
            rootNode.Nodes.Add(groupNode)
            Call CreateSQLTree(groupNode, filename, FileExtension)
        Next
    End Sub

    Private Sub LoadEasyBuilderNode()
        Dim groupNode As New UltraTreeGroupNode
        groupNode.Tag = "MEasyBuilderQuery"
        groupNode.Text = "Easy builder"
        groupNode.Key = String.Format("Grp{0}MEasyBuilderQuery", m_GroupID)
        groupNode.GroupID = m_GroupID
        Me.Nodes.Add(groupNode)
    End Sub

    Private Sub LoadStandardNode()
        Dim groupNode As New UltraTreeGroupNode
        groupNode.Tag = "MSQLStandard"
        groupNode.Text = "Standard"
        groupNode.Key = String.Format("Grp{0}MSQLStandard", m_GroupID)
        groupNode.GroupID = m_GroupID
        ' The subtree is filled before the node is attached, reading from the application base
        ' folder, while Mine below reads the user base folder.
        Call CreateSQLTree(groupNode, UserSettings.AppBase & "\Queries\Standard", ".sql")
        Me.Nodes.Add(groupNode)
    End Sub

    Private Sub LoadMineNode()
        Dim groupNode As New UltraTreeGroupNode
        groupNode.Tag = "MSQLMine"
        groupNode.Text = "Mine"
        groupNode.Key = String.Format("Grp{0}MSQLMine", m_GroupID)
        groupNode.GroupID = m_GroupID
        Call CreateSQLTree(groupNode, UserSettings.UserBase & "\Queries\Mine", ".sql")
        Me.Nodes.Add(groupNode)
    End Sub

    ''' <summary>
    ''' Clearing first keeps repeated calls from duplicating children; the branches are always added
    ''' in the order Easy builder, Standard, Mine.
    ''' </summary>
    Public Sub Load()
        Call Me.Nodes.Clear()
        Call LoadEasyBuilderNode()
        Call LoadStandardNode()
        Call LoadMineNode()
    End Sub

    Public Sub New(ByRef Db As DBAccess, ByVal GroupID As Integer)
        m_Db = Db
        m_GroupID = GroupID
        Me.Tag = "MGroupReports"
        Me.Text = "Group reports"
        Me.Key = String.Format("Grp{0}MGroupReports", m_GroupID)
    End Sub

End Class

Public Class NodeMyGroups
    Inherits UltraTreeGroupNode

    Private m_Db As DBAccess


    ''' <summary>
    ''' Nothing checks whether the group is already shown, so calling this twice for one GroupID
    ''' adds a second node.
    ''' </summary>
    Public Sub Add(ByVal GroupID As Integer)
        Dim groupNode As New NodeUserGroup(m_Db, GroupID)
        Call groupNode.Load()
        Call Nodes.Add(groupNode)
    End Sub

    Public Sub Delete(ByVal GroupID As Integer)
        ' Relies on NodeUserGroup using "Grp{GroupID}" as its Key, so the lookup by that key finds
        ' the node to remove.
        Call Nodes(String.Format("Grp{0}", GroupID)).Remove()
    End Sub

    Public Sub Refresh()
        Call Load()
    End Sub

    Public Sub Load()
        Dim dtUserGroups As New DataTable
        Dim strSQL As String = "SELECT UserGroups.[GroupID] FROM UserGroups "
        ' The query runs before Nodes.Clear, so a failing query leaves the existing children in
        ' place.
        Call m_Db.FillDataTable(strSQL, dtUserGroups)
        Call Nodes.Clear()

        Dim r As DataRow
        Dim groupNode As NodeUserGroup

        For Each r In dtUserGroups.Rows
            ' Each NodeUserGroup queries its title in its constructor and then builds two children
            ' in Load, so every group costs several database calls.
            groupNode = New NodeUserGroup(m_Db, CInt(r.Item("GroupID")))
            Call groupNode.Load()
            Call Nodes.Add(groupNode)
        Next
    End Sub

    Public Sub New(ByRef Db As DBAccess)
        m_Db = Db
        Me.Tag = "UMyGroups"
        Me.Text = "My groups"
        Me.Key = "UMyGroups"
        Me.Nodes.Override.Sort = SortType.Ascending
    End Sub
End Class


Public Class NodeUserGroup
    Inherits UltraTreeGroupNode

    Private m_Db As DBAccess
    Private m_Title As String

    Public ReadOnly Property Title() As String
        Get
            Return m_Title
        End Get
    End Property

    Private Sub GetTitle()
        Dim strSQL As String = String.Format("SELECT UserGroups.[Title] FROM UserGroups WHERE UserGroups.[GroupID] = {0}", m_GroupID)
        m_Title = m_Db.ExecuteScalar(strSQL).ToString
    End Sub

    Public Function HasGroupAssets() As Boolean
        Dim strSQL As String = String.Format("SELECT Count(*) FROM UserGroupAssets WHERE UserGroupAssets.[GroupID] = {0}", m_GroupID)
        Return CInt(m_Db.ExecuteScalar(strSQL)) > 0
    End Function

    ''' <summary>
    ''' Compares the node's current Text with the stored title and, if they differ, either reverts
    ''' the text on a name clash or writes the trimmed text to the database.
    ''' </summary>
    Public Sub SetTitle()
        Dim strSQL As String
        Dim dtCheckIfExistsFolder As New DataTable
        Dim FolderNameExists As Boolean

        If Me.Text <> m_Title Then
            ' The clash check excludes this group's own row and doubles single quotes, so "Bob's
            ' PCs" is queried as Title = 'Bob''s PCs'.
            strSQL = String.Format("SELECT Count(*) FROM UserGroups WHERE UserGroups.[Title] = '{0}' AND UserGroups.[GroupID] <> {1}", Me.Text.Trim.Replace("'", "''"), m_GroupID)
            FolderNameExists = (CInt(m_Db.ExecuteScalar(strSQL)) > 0)
            If FolderNameExists Then
                Me.Text = m_Title
                MessageBox.Show("A group by that name already exists.", "Duplicate group")
            Else
                m_Title = Me.Text.Trim
                strSQL = String.Format("UPDATE UserGroups SET UserGroups.[Title] = '{0}' WHERE UserGroups.[GroupID] = {1}", m_Title.Replace("'", "''"), m_GroupID)
                m_Db.ExecuteNonQuery(strSQL)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both children are fully loaded before the old ones are cleared, so the node is empty only
    ''' between Clear and the two Adds.
    ''' </summary>
    Public Sub Load()
        Dim groupNode As NodeComputerRecords
        Dim groupNode2 As NodeGroupReports
        groupNode = New NodeComputerRecords(m_Db, m_GroupID)
        groupNode2 = New NodeGroupReports(m_Db, m_GroupID)
        Call groupNode.Load()
        Call groupNode2.Load()

        Call Me.Nodes.Clear()
        Call Me.Nodes.Add(groupNode)
        Call Me.Nodes.Add(groupNode2)
        Me.Expanded = True
    End Sub

    Public Sub New(ByRef Db As DBAccess, ByVal GroupID As Integer)
        m_Db = Db
        m_GroupID = GroupID
        Call GetTitle()

        Me.Tag = "uUserGroup"
        Me.Text = m_Title
        Me.Key = String.Format("Grp{0}", m_GroupID)
    End Sub
End Class
