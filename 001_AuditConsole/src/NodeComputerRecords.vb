Imports Infragistics.Win.UltraWinTree

''' <summary>
''' The group's "Computer records" node, owning one NodeComputerType child each for Win32, Mac and
''' Linux. Its text shows their combined AssetCount, kept current through each child's
''' AssetCountChanged event.
''' </summary>
Public Class NodeComputerRecords
    Inherits UltraTreeGroupNode

    Private m_Text As String = "Computer records"
    Private m_Db As DBAccess
    Private m_AssetCount As Integer

    Private Win32ComputerRecords As NodeComputerType
    Private MacComputerRecords As NodeComputerType
    Private LinuxComputerRecords As NodeComputerType


    ''' <summary>
    ''' True when the group has at least one UserGroupProperties row.
    ''' </summary>
    Public Function HasProperties() As Boolean
        Dim sql As String = String.Format("SELECT Count(*) FROM UserGroupProperties WHERE UserGroupProperties.[GroupID] = {0}", m_GroupID)
        Return CInt(m_Db.ExecuteScalar(sql)) > 0
    End Function

    ''' <summary>
    ''' Counts of 5, 2 and 0 give the text "Computer records ( 7 )".
    ''' </summary>
    Private Sub OnAssetCount_Changed()
        m_AssetCount = Win32ComputerRecords.AssetCount + _
                       MacComputerRecords.AssetCount + _
                       LinuxComputerRecords.AssetCount
        Text = m_Text & String.Format(" ( {0} )", m_AssetCount)
    End Sub

    ''' <summary>
    ''' AssetTag is a type letter followed by the AID, so "B42" gives AID 42. A computer already in
    ''' the group is ignored. Otherwise "B" maps to Win32, "m" to Mac and any other letter to Linux,
    ''' and the child keyed for example "Grp7MWin32ComputerRecords" receives the asset.
    ''' </summary>
    Public Sub AddAsset(ByVal AssetTag As String)
        Dim AID As Integer = CInt(AssetTag.Substring(1))
        Dim AssetType As String
        Dim sql As String
        Dim computerTypeNode As NodeComputerType
        ' Check if this computer has already been added to the asset group
        sql = String.Format("SELECT Count(*) FROM UserGroupAssets WHERE UserGroupAssets.[GroupID] = {0} AND UserGroupAssets.[AID] = {1}", m_GroupID, AID)
        If CInt(m_Db.ExecuteScalar(sql)) = 0 Then
            ' Add this asset to the user groups assets table
            Select Case AssetTag.Substring(0, 1)
                Case "B"
                    AssetType = "Win32"
                Case "m"
                    AssetType = "Mac"
                Case Else
                    AssetType = "Linux"
            End Select

            sql = String.Format("INSERT INTO UserGroupAssets (GroupID, AID) VALUES ({0}, {1})", m_GroupID, AID)
            m_Db.ExecuteNonQuery(sql)

            computerTypeNode = CType(Nodes(String.Format("Grp{0}M{1}ComputerRecords", m_GroupID, AssetType)), NodeComputerType)
            computerTypeNode.AddAsset(AID)

        End If

    End Sub

    ''' <summary>
    ''' Clears this node's children before refreshing the three type nodes, then re-adds them in the
    ''' fixed order Win32, Mac, Linux.
    ''' </summary>
    Public Sub Refresh()

        Nodes.Clear()
        Win32ComputerRecords.Refresh()
        MacComputerRecords.Refresh()
        LinuxComputerRecords.Refresh()

        Nodes.Add(Win32ComputerRecords)
        Nodes.Add(MacComputerRecords)
        Nodes.Add(LinuxComputerRecords)

    End Sub
    ''' <summary>
    ''' Loads the three type nodes first and only then replaces this node's children with them, in
    ''' the same order as Refresh.
    ''' </summary>
    Public Sub Load()
        Win32ComputerRecords.Load()
        MacComputerRecords.Load()
        LinuxComputerRecords.Load()
        Nodes.Clear()
        Nodes.Add(Win32ComputerRecords)
        Nodes.Add(MacComputerRecords)
        Nodes.Add(LinuxComputerRecords)
    End Sub

    ''' <summary>
    ''' The count handlers are attached before any Load, so the first load already updates the text.
    ''' The type nodes appear under this node only after Load or Refresh.
    ''' </summary>
    Public Sub New(ByRef Db As DBAccess, ByVal GroupID As Integer)
        m_Db = Db
        m_GroupID = GroupID
        m_AssetCount = 0

        Tag = "MComputerRecords"
        Text = m_Text & String.Format(" ( {0} )", m_AssetCount)
        Key = String.Format("Grp{0}MComputerRecords", GroupID)
        Win32ComputerRecords = New NodeComputerType(m_Db, m_GroupID, "Win32")
        AddHandler Win32ComputerRecords.AssetCountChanged, AddressOf OnAssetCount_Changed
        MacComputerRecords = New NodeComputerType(m_Db, m_GroupID, "Mac")
        AddHandler MacComputerRecords.AssetCountChanged, AddressOf OnAssetCount_Changed
        LinuxComputerRecords = New NodeComputerType(m_Db, m_GroupID, "Linux")
        AddHandler LinuxComputerRecords.AssetCountChanged, AddressOf OnAssetCount_Changed

    End Sub

End Class
