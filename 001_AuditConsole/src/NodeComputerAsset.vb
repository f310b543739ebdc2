Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Shared
''' <summary>
''' Tree node for one computer (m_AID) inside a user group, with one child per asset table. The
''' public constructor builds a per-type template whose children come from ctlAssetTableMap, and
''' CloneNode stamps copies of it for each computer. Delete and DeleteAll write membership changes
''' to UserGroupAssets and UserGroupProperties before removing the node.
''' </summary>
Public Class NodeComputerAsset
    Inherits UltraTreeGroupNode

    ''' <summary>
    ''' Stays 0 on a template node; only CloneNode sets it.
    ''' </summary>
    Private m_AID As Integer
    Private m_Db As DBAccess

    ''' <summary>
    ''' Set after the first insertion, so Added is raised once even if the node is later re-added.
    ''' </summary>
    Private m_AddedToTree As Boolean

    ''' <summary>
    ''' Selects the tables mapped to AssetType plus the 'Common' ones, leaves out aliases starting
    ''' "Windows Security - ", and orders them by alias. Single quotes in AssetType are doubled
    ''' before being placed in the SQL text.
    ''' </summary>
    Private Sub LoadAssetTables(ByRef Db As DBAccess, ByVal AssetType As String)

        Dim AssetTables As DataTable
        Dim row As DataRow
        Dim ChildNode As UltraTreeNode
        Dim TableAlias, TableName, NodeTableStemAndName As String

        AssetTables = New DataTable
        m_Db = Db

        Dim sql As String = String.Format("SELECT ctlAssetTableMap.[TableAlias], ctlAssetTableMap.[TableName] " + _
                                          "FROM ctlAssetTableMap " + _
                                          "WHERE (ctlAssetTableMap.[AssetType] = '{0}' OR ctlAssetTableMap.[AssetType] = 'Common') AND " + _
                                          "NOT ctlAssetTableMap.[TableAlias] LIKE 'Windows Security - %'" + _
                                          "ORDER BY ctlAssetTableMap.[TableAlias]", Replace(AssetType, "'", "''"))
        Db.FillDataTable(sql, AssetTables)
        For Each row In AssetTables.Rows
            TableAlias = CStr(row("TableAlias"))
            TableName = CStr(row("TableName"))
            ' A table name starting "Windows Security -" is stamped "W", any other "A". For
            ' example, a child gets Tag "A,Tbl" and Key ",Alias", which CloneNode later rewrites
            ' per computer.
            NodeTableStemAndName = CStr(IIf(TableName.IndexOf("Windows Security -") = 0, "W", "A"))
            ' Create the node for this table
            ChildNode = New UltraTreeNode
            ChildNode.Tag = String.Format("{0},{1}", NodeTableStemAndName, TableName)
            ChildNode.Text = TableAlias
            ChildNode.Key = String.Format(",{0}", TableAlias)
            Nodes.Add(ChildNode)

        Next
    End Sub

    ''' <summary>
    ''' Returns image index 3 when Asset.NetworkAudit is 1, and 4 otherwise. It reads through m_Db,
    ''' so it must run on a node whose m_Db is set, as the template's is.
    ''' </summary>
    Private Function AssetIconCode(ByVal AID As Integer) As Integer
        Dim NetworkAudit As Boolean
        Dim sql As String
        sql = String.Format("SELECT Asset.[NetworkAudit] FROM Asset WHERE Asset.[AID] = {0}", AID)
        ' Gets network aduit flag. 1 is Network Audit and is 3, otherwise standalone audit = 4
        NetworkAudit = CInt(m_Db.ExecuteScalar(sql)) = 1
        If NetworkAudit Then
            Return 3
        Else
            Return 4
        End If

    End Function

    ''' <summary>
    ''' The cast requires SourceNode to be a NodeComputerAsset; any other node type throws
    ''' InvalidCastException.
    ''' </summary>
    Protected Overrides Sub InitializeFrom(ByVal SourceNode As UltraTreeNode)
        MyBase.InitializeFrom(SourceNode)
        Dim ggroup As NodeComputerAsset
        ggroup = CType(SourceNode, NodeComputerAsset)

    End Sub

    ''' <summary>
    ''' If a direct UserGroupAssets row links this computer to the group, that row is deleted.
    ''' Otherwise a UserGroupProperties row is inserted comparing Asset.[AssetID] NOT LIKE this
    ''' computer's AssetID, with Type '1'.
    ''' </summary>
    Public Sub Delete()
        Dim Records As Integer
        Dim AssetID As String
        Dim sql As String

        sql = String.Format("SELECT Count(*) FROM UserGroupAssets WHERE UserGroupAssets.[AID] = {0} AND UserGroupAssets.[GroupID] = {1}", m_AID, m_GroupID)
        Records = CInt(m_Db.ExecuteScalar(sql))
        If Records > 0 Then
            sql = String.Format("DELETE FROM UserGroupAssets WHERE UserGroupAssets.[AID] = {0} AND UserGroupAssets.[GroupID] = {1}", m_AID, m_GroupID)
            m_Db.ExecuteNonQuery(sql)
        Else
            sql = String.Format("SELECT Asset.[AssetID] FROM Asset WHERE Asset.[AID] = {0}", m_AID)
            AssetID = m_Db.ExecuteScalar(sql)
            sql = "INSERT INTO UserGroupProperties (GroupID,Field,Operator,FieldValue,Type) VALUES ({0},'{1}','{2}','{3}','{4}')"
            sql = String.Format(sql, m_GroupID, "Asset.[AssetID]", "NOT LIKE", Replace(AssetID, "'", "''"), "1")
            m_Db.ExecuteNonQuery(sql)
        End If

        ' A domain node whose only child is this one is removed along with it, so no empty domain
        ' folder is left.
        If TypeOf (Me.Parent) Is NodeComputerDomain And Me.Parent.Nodes.Count = 1 Then
            Me.Parent.Remove()
        End If
        Remove()

    End Sub

    ''' <summary>
    ''' Deletes the computer's UserGroupAssets rows for every group, not just m_GroupID; property
    ''' rows are left untouched.
    ''' </summary>
    Public Sub DeleteAll()
        Dim sql As String
        sql = String.Format("DELETE FROM UserGroupAssets WHERE UserGroupAssets.[AID] = {0}", m_AID)
        m_Db.ExecuteNonQuery(sql)
        Remove()

    End Sub

    ''' <summary>
    ''' For AID 42, GroupID 7 and AssetID "DOM\PC1", the copy gets Text "PC1" and Key "Grp7.42", and
    ''' a template Tag "B" becomes "B42". Each child carried over by InitializeFrom changes from Tag
    ''' "A,Tbl" to "A42,Tbl" and from Key ",Alias" to "Grp7.42,Alias".
    ''' </summary>
    Public Function CloneNode(ByVal AID As Integer, _
                   ByVal GroupID As Integer, _
                   ByVal AssetID As String) As NodeComputerAsset
        Dim newNode As NodeComputerAsset

        ' We must do a complete clone of this node including
        ' all the table i tags
        newNode = New NodeComputerAsset
        newNode.InitializeFrom(Me)
        newNode.Tag = newNode.Tag & AID
        newNode.Text = CStr(IIf(AssetID.Contains("\"), AssetID.Substring(AssetID.LastIndexOf("\"c) + 1), AssetID))
        newNode.Key = String.Format("Grp{0}.{1}", GroupID, AID)
        newNode.m_AID = AID
        newNode.m_Db = m_Db
        newNode.m_GroupID = GroupID
        newNode.Override.NodeAppearance.Image = AssetIconCode(AID)

        For x As Integer = 0 To newNode.Nodes.Count - 1
            newNode.Nodes(x).Tag = (newNode.Nodes(x).Tag.ToString()).Insert(1, CStr(AID))
            newNode.Nodes(x).Key = (newNode.Key) & (newNode.Nodes(x).Key)
        Next

        Return newNode

    End Function

    Delegate Sub AddedEventHandler()
    Public Event Added As AddedEventHandler
    ''' <summary>
    ''' Added is raised only on the first insertion into a collection; Removed is raised on every
    ''' removal.
    ''' </summary>
    Protected Overrides Sub OnAddedToCollection(ByVal primaryCollection As KeyedSubObjectsCollectionBase)
        MyBase.OnAddedToCollection(primaryCollection)
        If Not m_AddedToTree Then

            RaiseEvent Added()

        End If
        m_AddedToTree = True

    End Sub

    Delegate Sub RemovedEventHandler()
    Public Event Removed As RemovedEventHandler
    Protected Overrides Sub OnRemovedFromCollection(ByVal primaryCollection As KeyedSubObjectsCollectionBase)
        MyBase.OnRemovedFromCollection(primaryCollection)
        RaiseEvent Removed()

    End Sub

    ''' <summary>
    ''' Used only by CloneNode, so no asset tables are queried for copies.
    ''' </summary>
    Private Sub New()
        m_AddedToTree = False
    End Sub

    Public Sub New(ByRef Db As DBAccess, ByVal AssetType As String)
        m_AddedToTree = False
        ' The template Tag is "B" for Win32, otherwise the lowercased first letter: "Mac" gives
        ' "m" and "Linux" gives "l". NodeComputerRecords.AddAsset reads this letter back.
        Me.Tag = IIf(AssetType = "Win32", "B", AssetType.ToLower.Substring(0, 1))
        LoadAssetTables(Db, AssetType)
    End Sub

End Class
