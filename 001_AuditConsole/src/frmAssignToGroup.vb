Option Strict On
Option Explicit On

Public Class frmAssignToGroup


    Private m_Db As DBAccess
    Private m_AID As Integer

    ''' <summary>
    ''' Call this before showing the form. It stores the database and asset id that btnOK_Click
    ''' uses, adds one checkbox node per group keyed by its GroupID text, then ticks the groups
    ''' already linked to the asset.
    ''' </summary>
    Public Sub LoadGroups(ByVal Db As DBAccess, ByVal AID As Integer)


        Dim r As DataRow
        Dim rAsset As DataRow
        Dim dt As New DataTable
        Dim dtAsset As New DataTable


        m_Db = Db
        m_AID = AID

        m_Db.FillDataTable("SELECT UserGroups.[GroupID], UserGroups.[Title] FROM UserGroups", dtAsset)
        Dim GroupID As String
        Dim Title As String
        For Each r In dtAsset.Rows
            GroupID = r("GroupID").ToString
            Title = CType(r("Title"), String)
            Me.utGroups.Nodes.Add(New Infragistics.Win.UltraWinTree.UltraTreeNode(GroupID, Title))
        Next

        m_Db.FillDataTable(String.Format("SELECT UserGroupAssets.[GroupID] FROM UserGroupAssets WHERE UserGroupAssets.[AID] = {0}", m_AID), dt)
        For Each rAsset In dt.Rows
            GroupID = rAsset("GroupID").ToString
            ' The node is found by key, so each linked GroupID must match a group node added
            ' above. For example, a link row with GroupID 7 ticks the node keyed "7".
            Me.utGroups.Nodes.Item(GroupID).CheckedState = CheckState.Checked
        Next

    End Sub

  

    Private Sub btnAddNewGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewGroup.Click
        Dim i As Integer = 0
        Dim Title As String = "New group"
        Do While CInt(m_Db.ExecuteScalar(String.Format("SELECT Count(*) FROM UserGroups WHERE UserGroups.[Title] = '{0}'", Title))) > 0
            i += 1
            Title = String.Format("New group ({0})", i)
        Loop
        m_Db.ExecuteNonQuery(String.Format("INSERT INTO UserGroups (Title) VALUES ('{0}')", Title))
        Dim GroupID As String = m_Db.ExecuteScalar(String.Format("SELECT UserGroups.[GroupID] FROM UserGroups WHERE UserGroups.[Title] = '{0}'", Title))
        Me.utGroups.Nodes.Add(GroupID, Title).CheckedState = CheckState.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim iGroupID As Integer
        Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        ' Saving replaces every link for the asset: all of its rows are deleted, then one row is
        ' inserted for each checked node, so an unticked group loses its link. Each node key is
        ' converted back to an Integer GroupID.
        m_Db.ExecuteNonQuery(String.Format("DELETE FROM UserGroupAssets WHERE UserGroupAssets.[AID] = {0}", m_AID))
        For Each oNode In Me.utGroups.Nodes
            If oNode.CheckedState = CheckState.Checked Then
                iGroupID = CType(oNode.Key.ToString, Integer)
                m_Db.ExecuteNonQuery(String.Format("INSERT INTO UserGroupAssets (GroupID, AID) VALUES ({0}, {1})", iGroupID, m_AID))
            End If
        Next
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


End Class
