' Shows the assets of one asset type that belong to a user group. It combines assets linked
' directly through UserGroupAssets with assets matching the group's rules in UserGroupProperties.
' Load merges both sets into m_AllGroupAssets, a SortedList from full asset name to AID. Names of
' the form domain\machine go under per-domain NodeComputerDomain branches, and other names become
' direct children. Every asset node is cloned from the m_ComputerAssetNode template, and the
' clones' Added and Removed events drive m_AssetCount, the count in the node text, and
' AssetCountChanged.
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTabControl


Public Class NodeComputerType
    Inherits UltraTreeGroupNode

    Private m_Db As DBAccess
    Private m_Text As String
    Private m_AssetType As String
    Private m_AssetCount As Integer
    Private m_ComputerAssetNode As NodeComputerAsset
    ''' <summary>
    ''' Holds only the most recently created clone; each clone gets its handlers through AddHandler,
    ''' so earlier clones keep reporting after this field moves on.
    ''' </summary>
    Private WithEvents m_AssetNode As NodeComputerAsset
    Private m_dtGroupProperties As DataTable
    ''' <summary>
    ''' Maps the full AssetID name to its AID for every asset shown; Load rebuilds it and AddAsset
    ''' checks and extends it.
    ''' </summary>
    Private m_AllGroupAssets As New SortedList

    Public Event AssetCountChanged()

    Public ReadOnly Property AssetCount() As Integer
        Get
            Return m_AssetCount
        End Get
    End Property

    Private Sub OnAssetNode_Added()
        m_AssetCount += 1
        ' With m_Text "Windows PC" and the count going from 2 to 3, the text becomes "Windows PC (
        ' 3 )".
        Me.Text = m_Text & String.Format(" ( {0} )", m_AssetCount)
        RaiseEvent AssetCountChanged()
    End Sub

    Private Sub OnAssetNode_Removed()
        m_AssetCount -= 1
        ' When the count reaches zero the suffix is dropped, leaving only the type name.
        Me.Text = IIf(m_AssetCount > 0, m_Text & String.Format(" ( {0} )", m_AssetCount), m_Text)
        RaiseEvent AssetCountChanged()
    End Sub

    Public Sub AddAsset(ByVal AID As Integer)
        ' Duplicates are found by AID with a linear search over the values, because the name key
        ' is known only after the query below runs.
        If Not m_AllGroupAssets.ContainsValue(AID) Then
            Dim strAssetFullName As String
            Dim strAssetSortName As String
            Dim strSQL As String = String.Format("SELECT Asset.[AssetID] FROM Asset WHERE Asset.[AID] = {0}", AID)
            strAssetFullName = m_Db.ExecuteScalar(strSQL)
            ' The display name is the part after the last backslash, so "CORP\PC01" shows as
            ' "PC01". The node goes directly under this node, not under a domain branch as in
            ' Load.
            strAssetSortName = IIf(strAssetFullName.Contains("\"), strAssetFullName.Substring(strAssetFullName.LastIndexOf("\"c) + 1), strAssetFullName)

            m_AssetNode = m_ComputerAssetNode.CloneNode(AID, m_GroupID, strAssetSortName)
            AddHandler m_AssetNode.Added, AddressOf OnAssetNode_Added
            AddHandler m_AssetNode.Removed, AddressOf OnAssetNode_Removed
            Me.Nodes.Add(m_AssetNode)
            m_AllGroupAssets.Add(strAssetFullName, AID)
        End If
    End Sub

    ''' <summary>
    ''' Resets the count and text and notifies listeners before reloading, so the count restarts
    ''' from zero.
    ''' </summary>
    Public Sub Refresh()
        Me.Nodes.Clear()
        m_AssetCount = 0
        Me.Text = m_Text
        RaiseEvent AssetCountChanged()
        Call Load()
    End Sub

    Private Sub LoadGroupProperties()
        ' Each row is one rule: Field as Table.Column, an SQL operator, a value, and a
        ' DBAccess.Data_Types code for the value.
        Dim SQL = String.Format("SELECT UserGroupProperties.[Field],UserGroupProperties.[Operator],UserGroupProperties.[FieldValue],UserGroupProperties.[Type] FROM UserGroupProperties WHERE UserGroupProperties.[GroupID] = {0}", m_GroupID)
        m_dtGroupProperties = New DataTable
        m_Db.FillDataTable(SQL, m_dtGroupProperties)
    End Sub

    Private Function SQLLoadAssetsFromGroupPropertiesQuery() As String
        Dim col As New Collection
        Dim sLookupTableParts() As String
        Dim strSQL As String = ""
        Try
            strSQL = "SELECT Asset.[AID] as AID, Asset.[AssetID] as AssetID " & vbCrLf
            ' With no rules, the query is restricted to Asset.[AID] = 0, so the rule-based part
            ' adds nothing beyond an asset with that AID.
            If m_dtGroupProperties.Rows.Count = 0 Then
                strSQL &= "FROM Asset WHERE Asset.[AID] = 0"
                Return strSQL
            End If

            'Create a list of all JOINs
            col.Add("ASSET", "ASSET")
            ' The Collection is keyed by the upper-cased table name, with ASSET seeded first. A
            ' repeated table, or a rule on Asset itself, makes Add throw, and the empty Catch
            ' drops that duplicate, keeping the first spelling seen.
            For Each r As DataRow In m_dtGroupProperties.Rows
                sLookupTableParts = CStr(r(0)).Split(CType(".", Char))
                Try
                    col.Add(sLookupTableParts(0), sLookupTableParts(0).ToUpper)
                Catch ex As Exception : End Try
            Next

            'Create all joins
            strSQL &= vbCrLf & "FROM "
            Dim sJoin As String
            If col.Count > 1 Then
                ' Asset is removed so it is not joined to itself, and each further table is
                ' left-joined on AID around the previous join. Rules on Disk and Cpu give ((Asset
                ' LEFT JOIN Disk ON Disk.AID = Asset.AID) LEFT JOIN Cpu ON Cpu.AID = Asset.AID).
                col.Remove("ASSET")
                sJoin = Nothing
                Dim JoinIndex = 0
                For Each str As String In col
                    If JoinIndex = 0 Then
                        sJoin = " (Asset LEFT JOIN " & str & " ON " & str & ".AID = Asset.AID) " & vbCrLf
                    Else
                        sJoin = "  (" & sJoin & " LEFT JOIN " & str & " ON " & str & ".AID = Asset.AID)" & vbCrLf
                    End If
                    JoinIndex += 1
                Next
                strSQL &= sJoin
            Else
                strSQL &= "Asset"
            End If


            Dim sField As String
            Dim sValue As String
            Dim nValueType As DBAccess.Data_Types
            Dim sOperator As String
            Dim i As Integer = 0
            For Each r As DataRow In m_dtGroupProperties.Rows
                sField = r.Item(0)
                sOperator = r.Item(1)
                ' Single quotes are stripped from the value, not doubled, before it is spliced
                ' into the SQL text.
                sValue = CStr(r.Item(2)).Replace("'", "")
                nValueType = CType(r.Item(3), DBAccess.Data_Types)
                sLookupTableParts = sField.Split(CType(".", Char))
                ' Only Table.Column fields become conditions; the first gets WHERE and later ones
                ' get AND.
                If sLookupTableParts.Length = 2 Then

                    If i = 0 Then
                        strSQL = strSQL & " WHERE "
                    Else
                        strSQL = strSQL & vbCrLf & "  AND "
                    End If

                    If sLookupTableParts(0).ToUpper = "SWPACKAGEANDWIN32FOUNDFILES" AndAlso sLookupTableParts(1).ToUpper = "CRYPACKAGE" Then
                        ' Rules on this column compare against its stored form, so the value
                        ' passes through Utils.EnDeCrypt first.
                        sValue = Utils.EnDeCrypt(sValue)
                    End If

                    Select Case nValueType
                        Case DBAccess.Data_Types.typeString
                            strSQL = strSQL & String.Format("{0} {1} '", sField, sOperator)
                            ' Any operator ending in LIKE, NOT LIKE included, gets % on both
                            ' sides, so LIKE with value abc gives Field LIKE '%abc%'.
                            If sOperator.EndsWith("LIKE") Then
                                strSQL = strSQL & "%" & sValue & "%"
                            Else
                                strSQL = strSQL & sValue
                            End If
                            strSQL = strSQL & "'"

                        Case DBAccess.Data_Types.typeDateTime
                            strSQL = strSQL & String.Format("{0} {1} ", sField, sOperator)
                            ' Dates use the raw column value rather than the quote-stripped
                            ' string, formatted for the database by Utils.SQLDateFormat.
                            Dim dtVal As Date = r(2)
                            strSQL = strSQL & Utils.SQLDateFormat(m_Db, dtVal)

                        Case DBAccess.Data_Types.typeInt32, DBAccess.Data_Types.typeInt16, DBAccess.Data_Types.typeDecimal
                            strSQL = strSQL & String.Format("{0} {1} {2}", sField, sOperator, sValue)
                    End Select
                    i += 1
                End If
            Next
            strSQL = strSQL & String.Format(" AND Asset.[AssetType] = '{0}'", m_AssetType)
            Return strSQL
        Catch ex As Exception
            ' On any error the message is shown and a query limited to AID 0 is returned, so Load
            ' can still run its fill.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "NodeComputerType.SQLLoadAssetsFromGroupPropertiesQuery: " & m_AssetType)
            Return "SELECT Asset.[AID] as AID, Asset.[AssetID] as AssetID FROM Asset WHERE Asset.[AID] = 0"
        End Try
    End Function

    Private Function SQLLoadGroupAssetsQuery() As String
        Return String.Format("SELECT UserGroupAssets.[AID], Asset.[AssetID] FROM UserGroupAssets, Asset WHERE UserGroupAssets.[GroupID] = {0} AND UserGroupAssets.[AID] = Asset.[AID] AND Asset.[AssetType] = '{1}' ORDER BY Asset.[AssetID]", m_GroupID, m_AssetType)
    End Function

    Public Sub Load()
        Try
            Dim dtInDB As New DataTable
            Dim dtMatchGroupProperties As New DataTable
            Dim AllGroupAssets As New DataTable
            Dim AssetID As String = "", Asset As String = "", NetworkDomain As String = "", LastNetworkDomain As String = ""

            'Load group properties
            Call LoadGroupProperties()
            m_AllGroupAssets.Clear()

            'Get all assets directly related to group
            Call m_Db.FillDataTable(SQLLoadGroupAssetsQuery(), AllGroupAssets)

            'Get all assets which match group properties
            Call m_Db.FillDataTable(SQLLoadAssetsFromGroupPropertiesQuery(), dtMatchGroupProperties)
            Dim AID As Integer
            Dim r As DataRow
            For Each r In AllGroupAssets.Rows
                AID = CInt(r("AID"))
                AssetID = r("AssetID").ToString
                ' A duplicate AssetID among the direct rows makes SortedList.Add throw, which the
                ' outer Catch reports, ending the load.
                m_AllGroupAssets.Add(AssetID, AID)
            Next

            For Each r In dtMatchGroupProperties.Rows
                AID = CInt(r("AID"))
                AssetID = r("AssetID").ToString
                ' Direct members go in first, so when a rule match has the same name, the direct
                ' entry's AID is kept.
                If Not m_AllGroupAssets.ContainsKey(AssetID) Then
                    m_AllGroupAssets.Add(AssetID, AID)
                End If
            Next

            'Load nodes
            Me.Nodes.Clear()
            Dim AssetNode As NodeComputerDomain
            For Each AssetID In m_AllGroupAssets.Keys
                AID = m_AllGroupAssets.Item(AssetID)
                ' Keys come out sorted, and a new domain branch starts whenever the text before
                ' the last backslash differs from the previous key's. "CORP\PC01", "CORP\PC02",
                ' "LAB\PC09" yield two branches, and "A\B\PC" has domain "A\B".
                If AssetID.Contains("\") Then
                    NetworkDomain = AssetID.Substring(0, AssetID.LastIndexOf("\"c))
                    Asset = AssetID.Substring(AssetID.LastIndexOf("\"c) + 1)
                    If LastNetworkDomain <> NetworkDomain Then
                        LastNetworkDomain = NetworkDomain
                        AssetNode = New NodeComputerDomain(m_GroupID, AssetID)
                        Call Me.Nodes.Add(AssetNode)
                    End If
                    m_AssetNode = m_ComputerAssetNode.CloneNode(AID, m_GroupID, Asset)
                    AddHandler m_AssetNode.Added, AddressOf OnAssetNode_Added
                    AddHandler m_AssetNode.Removed, AddressOf OnAssetNode_Removed
                    AssetNode.Nodes.Add(m_AssetNode)
                End If
            Next

            For Each AssetID In m_AllGroupAssets.Keys
                AID = m_AllGroupAssets.Item(AssetID)
                ' LastIndexOf returns -1 for a name without a backslash, so the substring starts
                ' at 0 and keeps the whole name.
                Asset = AssetID.Substring(AssetID.LastIndexOf("\"c) + 1)
                If Not AssetID.Contains("\") Then
                    m_AssetNode = m_ComputerAssetNode.CloneNode(AID, m_GroupID, Asset)
                    AddHandler m_AssetNode.Added, AddressOf OnAssetNode_Added
                    AddHandler m_AssetNode.Removed, AddressOf OnAssetNode_Removed
                    Me.Nodes.Add(m_AssetNode)
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "NodeComputerType.Load: " & m_AssetType)
        End Try

    End Sub

    Public Sub New(ByRef Db As DBAccess, ByVal GroupID As Integer, ByVal AssetType As String)
        m_Db = Db
        m_GroupID = GroupID
        m_AssetType = AssetType
        m_AssetCount = 0
        ' The type code Win32 is displayed as Windows PC; any other type shows its own code.
        m_Text = IIf(AssetType = "Win32", "Windows PC", AssetType)

        Me.Tag = String.Format("M{0}ComputerRecords", AssetType)
        Me.Text = m_Text
        ' GroupID 5 with type Win32 gives Tag MWin32ComputerRecords and Key
        ' Grp5MWin32ComputerRecords.
        Me.Key = String.Format("Grp{0}{1}", GroupID, Me.Tag)
        Me.Override.Sort = Infragistics.Win.UltraWinTree.SortType.Ascending

        ' Template that clones are made from; its own Added and Removed events also feed the
        ' count.
        m_ComputerAssetNode = New NodeComputerAsset(m_Db, m_AssetType)
        AddHandler m_ComputerAssetNode.Added, AddressOf OnAssetNode_Added
        AddHandler m_ComputerAssetNode.Removed, AddressOf OnAssetNode_Removed

    End Sub
End Class
