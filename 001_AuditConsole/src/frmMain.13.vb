Option Strict Off
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinTree

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds two levels under nNodeOS in one pass: a node per distinct OS caption, each with one
    ''' child per distinct serial number, and both levels labelled with a COUNT(*) of matching rows.
    ''' The machines under a serial node are loaded only when it is selected.
    ''' </summary>
    Private Sub OperatingSystems()
        Trace.WriteLine("frmMain.OperatingSystem")

        Try
            Dim sSQL As String
            sSQL = "SELECT DISTINCT Caption FROM Win32_OperatingSystem"

            Dim oSoftware As New DataTable
            m_db.FillDataTable(sSQL, oSoftware)

            Dim loop1 As Int32
            loop1 = 0
            Dim dtrSoftware As DataRow
            For Each dtrSoftware In oSoftware.Rows
                ' Null captions are skipped, and loop1 only advances for non-null rows, so OS keys
                ' stay contiguous: "6.0", "6.1", and so on.
                If dtrSoftware.IsNull(0) = False Then
                    Dim sOSName As String
                    sOSName = dtrSoftware(0)

                    ' Get count of assets
                    sSQL = "SELECT COUNT(*) FROM Win32_OperatingSystem" & " WHERE Caption = '" & sOSName.Replace("'", "''") & "'"


                    ' Single quotes are doubled before they go into the literal, so a caption such
                    ' as O'Brien becomes 'O''Brien' and stays inside the string.
                    Dim sCount As String
                    sCount = m_db.ExecuteScalar(sSQL)

                    Dim n1 As UltraTreeNode
                    ' The label is the caption followed by " ( count )", e.g. "Windows 10 Pro ( 12
                    ' )"; AddSerialNumberNodes later cuts this suffix off to recover the caption.
                    n1 = nNodeOS.Nodes.Add("6." & loop1, sOSName & " ( " & sCount & " )")
                    ' The "O" prefix marks an OS node; UltraTree1_BeforeSelect has no "O" case, so
                    ' these nodes only show the serials added here.
                    n1.Tag = "O" & sOSName

                    sSQL = "SELECT DISTINCT SerialNumber FROM Win32_OperatingSystem WHERE Caption = '" & sOSName.Replace("'", "''") & "'"

                    Dim oSoftware1 As New DataTable
                    Dim loop2 As Int32
                    loop2 = 0

                    m_db.FillDataTable(sSQL, oSoftware1)
                    Dim dtrSoftware1 As DataRow
                    For Each dtrSoftware1 In oSoftware1.Rows
                        If dtrSoftware1.IsNull(0) = False Then
                            Dim sOSSN As String
                            sOSSN = CType(dtrSoftware1(0), String)

                            ' Do we need to count the instances?
                            sSQL = "SELECT COUNT(*) FROM Win32_OperatingSystem" & " WHERE Caption = '" & sOSName.Replace("'", "''") _
                                    & "' AND SerialNumber = '" & sOSSN.Replace("'", "''") & "'"

                            sCount = m_db.ExecuteScalar(sSQL)

                            Dim n2 As UltraTreeNode
                            ' Serial keys combine both counters, e.g. "4.1.0" is the first serial
                            ' of the second OS; machine nodes later extend this key with another
                            ' ".n".
                            n2 = n1.Nodes.Add("4." & loop1 & "." & loop2, sOSSN & " ( " & sCount & " )")
                            ' The "N" tag makes UltraTree1_BeforeSelect call AddSerialNumberNodes,
                            ' which reads the caption and serial back from the node texts rather
                            ' than from this tag.
                            n2.Tag = "N" & sOSSN
                            loop2 += 1
                        End If
                    Next dtrSoftware1

                    loop1 += 1
                End If
            Next dtrSoftware

        Catch ex As Exception
            LogError("frmMain.OperatingSystem", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the software dictionary under nNodeDict as two groups: file-signature packages from
    ''' SWPackage/SWSignatureData and distinct registry packages from Win32_RegisteredPackage. Each
    ''' package node gets an ArrayList tag that AddFileNodes or AddRegNodes later turns into a query
    ''' for matching machines.
    ''' </summary>
    Private Sub RefreshDictionary()
        Trace.WriteLine("frmMain.RefreshDictionary")

        Try
            Dim oSoftware As New DataTable
            Dim sSQL As String

            ' Clearing first means that each call replaces both groups instead of adding duplicate
            ' "FileMatch"/"RegMatch" keys.
            nNodeDict.Nodes.Clear()

            ' Create the software type list
            sSQL = "SELECT SWSignatureData.FileName, SWSignatureData.[Size], SWSignatureData.Magic, SWPackage.CryPackage, SWPackage.MajorVersion, " & _
                        "SWPackage.MinorVersion, SWPackage.Company, SWPackage.AID " & _
                    "FROM SWPackage INNER JOIN SWSignatureData ON SWPackage.AID = SWSignatureData.AID " & _
                    "WHERE SWSignatureData.Identifying=1"

            ' Column order used below: 0 FileName, 1 Size, 2 Magic, 3 CryPackage, 4 MajorVersion,
            ' 5 MinorVersion, 6 Company, 7 AID.
            m_db.FillDataTable(sSQL, oSoftware)
            Dim dtrSoftware As DataRow
            ' FileName and CryPackage are passed through EnDeCrypt, and the version and company
            ' columns are trimmed, in place, so that sorting and labels use the processed text.
            For Each dtrSoftware In oSoftware.Rows
                If dtrSoftware.IsNull(0) = False Then
                    dtrSoftware(0) = EnDeCrypt(dtrSoftware(0)).Trim
                End If
                If dtrSoftware.IsNull(3) = False Then
                    dtrSoftware(3) = EnDeCrypt(dtrSoftware(3)).Trim
                End If
                If dtrSoftware.IsNull(4) = False Then
                    dtrSoftware(4) = CStr(dtrSoftware(4)).Trim
                End If
                If dtrSoftware.IsNull(5) = False Then
                    dtrSoftware(5) = CStr(dtrSoftware(5)).Trim
                End If
                If dtrSoftware.IsNull(6) = False Then
                    dtrSoftware(6) = CStr(dtrSoftware(6)).Trim
                End If
            Next dtrSoftware
            ' AcceptChanges commits the edits above as the rows' current values before the
            ' DataView reads them.
            oSoftware.AcceptChanges()

            Dim n1 As UltraTreeNode
            n1 = nNodeDict.Nodes.Add("FileMatch", cSoftwareFileMatch)
            n1.Tag = "MSoftwareFileMatch"

            ' Sorting on package, then major and minor version, puts versions of the same package
            ' next to each other in the tree.
            Dim dvSoftware As New DataView(oSoftware, "", "CryPackage,MajorVersion,MinorVersion", DataViewRowState.CurrentRows)
            dvSoftware.Sort = "CryPackage,MajorVersion,MinorVersion"
            dvSoftware.ApplyDefaultSort = False

            Dim loop1 As Int32
            loop1 = 0

            Dim dtrSoftareView As DataRowView
            For Each dtrSoftareView In dvSoftware
                Dim sName As String
                If dtrSoftareView.Row.IsNull(0) Then
                    sName = "Unknown"
                Else
                    sName = dtrSoftareView(0)
                End If

                ' sMajorVers and sMinorVers actually receive column 1 (Size) and column 2 (Magic);
                ' AddFileNodes puts them into its query unquoted, so they default to "0" on null
                ' rather than to an empty string.
                Dim sMajorVers As String
                If dtrSoftareView.Row.IsNull(1) Then
                    sMajorVers = "0"
                Else
                    sMajorVers = CStr(dtrSoftareView(1))
                End If

                Dim sMinorVers As String
                If dtrSoftareView.Row.IsNull(2) Then
                    sMinorVers = "0"
                Else
                    sMinorVers = CStr(dtrSoftareView(2))
                End If

                Dim sPackage As String
                If dtrSoftareView.Row.IsNull(3) Then
                    sPackage = "Null"
                Else
                    sPackage = dtrSoftareView(3)
                End If

                Dim sVersion As String
                If dtrSoftareView.Row.IsNull(4) Then
                    sVersion = ""
                Else
                    sVersion = dtrSoftareView(4)
                End If

                Dim sComment As String
                If dtrSoftareView.Row.IsNull(5) Then
                    sComment = ""
                Else
                    sComment = dtrSoftareView(5)
                End If

                ' An AID of -1 stands in for a null AID; it is stored in the tag but AddFileNodes
                ' does not use it.
                Dim lAID As Int32
                If dtrSoftareView.Row.IsNull(7) Then
                    lAID = -1
                Else
                    lAID = CType(dtrSoftareView(7), Int32)
                End If

                ' Joins MajorVersion and MinorVersion, e.g. "5" and "2" give " v 5.2", "" and "2"
                ' give " v 2", and both empty give no version text.
                Dim sTmp As String
                sTmp = sVersion
                If sTmp.Length > 0 Then
                    If sComment.Length > 0 Then
                        sTmp = sTmp & "." & sComment
                    End If
                Else
                    sTmp = sComment
                End If
                If sTmp.Length > 0 Then
                    sTmp = " v " & sTmp
                End If

                ' sComment is reused here for the company, e.g. " - 'X' ", so a label reads
                ' "Package - 'X'  v 5.2".
                If dtrSoftareView.Row.IsNull(6) Then
                    sComment = ""
                Else
                    sComment = " - '" & dtrSoftareView(6) & "' "
                End If

                Dim n2 As UltraTreeNode
                n2 = n1.Nodes.Add("F." & loop1, sPackage & sComment & sTmp)

                ' Tag layout for "F": type, FileName, Size, Magic, AID; AddFileNodes reads items 1
                ' to 3 and needs at least four items.
                Dim oParams As New ArrayList
                oParams.Add("F")
                oParams.Add(sName)
                oParams.Add(sMajorVers)
                oParams.Add(sMinorVers)
                oParams.Add(lAID)
                n2.Tag = oParams

                loop1 += 1
            Next dtrSoftareView

            ' The count is only shown when the group has children, so an empty group keeps its
            ' bare caption.
            If n1.Nodes.Count > 0 Then n1.Text &= " ( " & n1.Nodes.Count & " )"

            ' DISTINCT with ORDER BY gives one node per name, version and creator combination,
            ' already sorted, so no DataView is needed here.
            sSQL = "SELECT DISTINCT RegisteredName, Version, Creator FROM Win32_RegisteredPackage" & " ORDER BY RegisteredName, Version, Creator;"

            oSoftware = New DataTable
            m_db.FillDataTable(sSQL, oSoftware)

            n1 = nNodeDict.Nodes.Add("RegMatch", cSoftwareRegistry)
            n1.Tag = "MSoftwareRegistry"

            loop1 = 0
            Dim dtrRow As DataRow
            For Each dtrRow In oSoftware.Rows
                Dim sName As String
                ' A null name becomes the text "Null", which is later matched as that literal
                ' string in AddRegNodes.
                If dtrRow.IsNull(0) Then
                    sName = "Null"
                Else
                    sName = dtrRow(0)
                End If

                Dim sVersion As String
                If dtrRow.IsNull(1) Then
                    sVersion = ""
                Else
                    sVersion = dtrRow(1)
                End If

                Dim sCreator As String
                If dtrRow.IsNull(2) Then
                    sCreator = ""
                Else
                    sCreator = dtrRow(2)
                End If

                ' Tag layout for "R": type, name, creator, version; AddRegNodes requires exactly
                ' these four items in this order.
                Dim oParams As New ArrayList
                oParams.Add("R")
                oParams.Add(sName)
                oParams.Add(sCreator)
                oParams.Add(sVersion)

                Dim sTmp As String
                sTmp = sVersion
                If sTmp.Length > 0 Then
                    sTmp = " v " & sTmp
                End If

                ' The creator is decorated only after it is copied into oParams, so the tag keeps
                ' the raw value that the query needs.
                If sCreator.Length > 0 Then
                    sCreator = " - '" & sCreator & "' "
                End If

                Dim n2 As UltraTreeNode
                ' Keys "R.0", "R.1", … are unique only within this group; their machine children
                ' extend them with ".n".
                n2 = n1.Nodes.Add("R." & loop1, sName & sCreator & sTmp)
                n2.Tag = oParams

                loop1 += 1
            Next dtrRow

            If n1.Nodes.Count > 0 Then n1.Text &= " ( " & n1.Nodes.Count & " )"


        Catch ex As Exception
            Trace.WriteLine("frmMain.RefreshDictionary Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds nNodeLic from LicenseMapper in three levels: a node per vendor (tag "V" and the
    ''' vendor), under it a node per product name (ArrayList tag "v", vendor, name), and under that
    ''' a node per licence record (tag "I" and the LicID) whose machines AddAssetNodes loads when it
    ''' is selected. A licence label is its versions and serial number followed by installations
    ''' found and licences bought, e.g. "2003 - ABC-123 ( 12 / 10 )". ClearNodes empties the branch
    ''' first; TreeRefresh has already emptied it and passes False.
    ''' </summary>
    Private Sub RebuildSoftwareLicenseRecords(ByVal ClearNodes As Boolean)
        Trace.WriteLine("frmMain.RebuildSoftwareLicenseRecords " & ClearNodes)

        Try
            If ClearNodes Then nNodeLic.Nodes.Clear()

            Dim oLicenses As New DataTable
            m_db.FillDataTable("SELECT LicID, Vendor, Name, Versions, LicenseSerialNum, NumLicenses FROM LicenseMapper ORDER BY Vendor, Name, Versions", oLicenses)

            Dim nVendor As UltraTreeNode = Nothing
            Dim nName As UltraTreeNode = Nothing
            Dim sVendor As String = Nothing
            Dim sName As String = Nothing
            Dim dtrRow As DataRow
            For Each dtrRow In oLicenses.Rows
                ' The rows arrive sorted, so a change of vendor or name starts a new branch.
                If nVendor Is Nothing OrElse GetRowString(dtrRow, "Vendor") <> sVendor Then
                    sVendor = GetRowString(dtrRow, "Vendor")
                    nVendor = nNodeLic.Nodes.Add("L." & nNodeLic.Nodes.Count, sVendor)
                    nVendor.Tag = "V" & sVendor
                    nName = Nothing
                End If
                If nName Is Nothing OrElse GetRowString(dtrRow, "Name") <> sName Then
                    sName = GetRowString(dtrRow, "Name")
                    nName = nVendor.Nodes.Add(nVendor.Key & "." & nVendor.Nodes.Count, sName)
                    Dim oParams As New ArrayList
                    oParams.Add("v")
                    oParams.Add(sVendor)
                    oParams.Add(sName)
                    nName.Tag = oParams
                End If

                Dim iLicID As Int32 = GetRowInteger(dtrRow, "LicID", 0, True)
                Dim sText As String = GetRowString(dtrRow, "Versions")
                If GetRowString(dtrRow, "LicenseSerialNum").Length > 0 Then sText &= " - " & GetRowString(dtrRow, "LicenseSerialNum")
                Dim nLic As UltraTreeNode
                nLic = nName.Nodes.Add(nName.Key & "." & nName.Nodes.Count, sText & " ( " & GenSoftwareLicenseTotal(iLicID).Count & " / " & GetRowInteger(dtrRow, "NumLicenses", 0, True) & " )")
                nLic.Tag = "I" & iLicID
            Next dtrRow

        Catch ex As Exception
            LogError("frmMain.RebuildSoftwareLicenseRecords", ex, False)
        End Try
    End Sub

    'This second step of the dictionary is so that on your first display you have the top level nodes
    '  then the second part loads the leaves.  Otherwise the whole dictionary load stalled the interface too much.
    Private Sub RefreshDictionaryFillIn()
        ' Walks every package node in both dictionary groups and loads its machines by the same
        ' tag rules that UltraTree1_BeforeSelect uses.
        Trace.WriteLine("frmMain.RefreshDictionaryFillIn")

        Try
            Dim n1 As UltraTreeNode
            For Each n1 In nNodeDict.Nodes

                Dim n2 As UltraTreeNode
                For Each n2 In n1.Nodes
                    Dim oTag As Object
                    oTag = n2.Tag

                    If oTag Is Nothing Then
                        Trace.WriteLine("frmMain.RefreshDictionaryFillIn Tag is nothing")
                    Else
                        ' The tag's runtime type name picks the branch; package nodes carry
                        ' ArrayLists, and any other type is only traced.
                        Select Case oTag.GetType.Name

                            Case "ArrayList"
                                Dim oArray As ArrayList
                                oArray = oTag

                                Dim sType As String
                                sType = oArray.Item(0)

                                Select Case sType
                                    Case "F"
                                        ' A package that already has children is skipped and the
                                        ' pass moves on to the next node.
                                        If n2.Nodes.Count > 0 Then Continue For
                                        AddFileNodes(n2, n2.Key, oArray)
                                    Case "R"
                                        If n2.Nodes.Count > 0 Then Continue For
                                        AddRegNodes(n2, n2.Key, oArray)
                                End Select

                            ' String-tagged nodes are skipped here without a trace.
                            Case "String"
                            Case Else
                                Trace.WriteLine("frmMain.RefreshDictionaryFillIn Unknown type " & oTag.GetType.Name)
                        End Select
                    End If

                Next n2

            Next n1
        Catch ex As Exception
            Trace.WriteLine("frmMain.RefreshDictionaryFillIn Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a node's children lazily when it is about to be selected, dispatching on the tag:
    ''' ArrayList tags ("F", "R") for dictionary packages and one-letter-prefixed strings ("N", "I")
    ''' for serials and licences.
    ''' </summary>
    Private Sub UltraTree1_BeforeSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeSelectEventArgs) Handles UltraTree1.BeforeSelect

        Try
            Dim rNode As UltraTreeNode
            rNode = Nothing

            ' When NewSelections is empty the indexer throws and rNode stays Nothing, so
            ' deselection ends quietly at the check below.
            Try
                rNode = e.NewSelections(0)
            Catch axx As Exception
                Trace.WriteLine("frmMain.UltraTree1_BeforeSelect No new selection !")
            End Try

            If rNode Is Nothing Then Return

            Dim oTag As Object
            oTag = e.NewSelections(0).Tag

            If oTag Is Nothing Then
                Trace.WriteLine("frmMain.UltraTree1_BeforeSelect Tag is nothing")
                Return
            End If

            Select Case oTag.GetType.Name
                Case "ArrayList"
                    Dim oParams As ArrayList
                    oParams = oTag

                    Dim sType As String
                    sType = oParams.Item(0)

                    Trace.WriteLine("frmMain.UltraTree1_BeforeSelect '" & sType & "'")

                    Select Case sType
                        Case "F"
                            ' A node that already has children is treated as loaded, so each node
                            ' queries the database only once.
                            If rNode.Nodes.Count > 0 Then Return
                            AddFileNodes(rNode, rNode.Key, oParams)
                        Case "R"
                            If rNode.Nodes.Count > 0 Then Return
                            AddRegNodes(rNode, rNode.Key, oParams)
                    End Select
                ' String tags are a one-letter type followed by a payload; "O", "B" and "M" tags
                ' match no case below and do nothing.
                Case "String"
                    Dim sTag As String
                    sTag = CStr(oTag)
                    If sTag Is Nothing Then Return

                    Trace.WriteLine("frmMain.UltraTree1_BeforeSelect '" & sTag & "'")

                    Dim sType As String
                    ' An empty tag makes Substring throw, which the outer Catch logs.
                    sType = sTag.Substring(0, 1)

                    sTag = sTag.Remove(0, 1)

                    Select Case sType
                        Case "N"
                            If rNode.Nodes.Count > 0 Then Return
                            AddSerialNumberNodes(rNode)
                        Case "I"
                            If rNode.Nodes.Count > 0 Then Return
                            ' For "I" the payload must be numeric text, since CInt converts it
                            ' into the licence id passed to AddAssetNodes.
                            AddAssetNodes(rNode, rNode.Key, CInt(sTag))
                    End Select

                Case Else
                    Trace.WriteLine("frmMain.UltraTree1_BeforeSelect Unknown type " & oTag.GetType.Name)
            End Select

        Catch ex As Exception
            LogError("frmMain.UltraTree1_BeforeSelect", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the machines that have the OS caption and serial number shown by this node and its
    ''' parent. Each one becomes a child node tagged "B" with its AID.
    ''' </summary>
    Private Sub AddSerialNumberNodes(ByVal RootNode As UltraTreeNode)

        Try
            Dim oSoftware As New DataTable

            Dim sBase As String
            sBase = RootNode.Key

            Dim sSN As String
            Dim iPos As Int32
            ' The label "Windows 10 Pro ( 12 )" gives "Windows 10 Pro"; LastIndexOf takes the
            ' final " (", so a name that itself contains " (" is kept whole.
            sSN = RootNode.Parent.Text
            iPos = sSN.LastIndexOf(" (")
            Dim sOSName As String
            sOSName = sSN.Substring(0, iPos)

            ' A label without " (" gives iPos = -1, which makes Substring throw, and the Catch
            ' logs it.
            sSN = RootNode.Text
            iPos = sSN.LastIndexOf(" (")
            Dim sOSSerialNumber As String
            sOSSerialNumber = sSN.Substring(0, iPos)

            ' Get count of assets
            Dim sSQL As String
            ' ORDER BY 1,2 sorts by AssetID, then AID, so the child order is stable between loads.
            sSQL = "SELECT DISTINCT Asset.[AssetID], Asset.AID, Asset.NetworkAudit FROM Asset LEFT JOIN Win32_OperatingSystem ON Win32_OperatingSystem.AID = Asset.AID " & _
                    " WHERE Win32_OperatingSystem.Caption = '" & sOSName.Replace("'", "''") & "' AND Win32_OperatingSystem.SerialNumber = '" & sOSSerialNumber.Replace("'", "''") & "' ORDER BY 1,2"

            m_db.FillDataTable(sSQL, oSoftware)
            Dim loop1 As Int32
            loop1 = 0
            Dim dtrRow As DataRow
            For Each dtrRow In oSoftware.Rows
                Dim sBase1 As String
                sBase1 = sBase & "." & loop1
                Dim iNetScan As Int32
                iNetScan = GetRowInteger(dtrRow, "NetworkAudit", 0, True)

                Dim nNode As UltraTreeNode
                nNode = RootNode.Nodes.Add(sBase1, CStr(dtrRow(0)))

                ' The "B" tag stores the AID, while the text shows column 0, the AssetID.
                nNode.Tag = "B" & CInt(dtrRow(1))

                If iNetScan > 0 Then
                    nNode.Override.NodeAppearance.Image = 3
                Else
                    nNode.Override.NodeAppearance.Image = 4
                End If

                loop1 += 1
            Next dtrRow

        Catch ex As Exception
            LogError("frmMain.AddSerialNumberNodes", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the machines whose Win32FilesFound rows match the package's file name, size and magic
    ''' value taken from the "F" tag.
    ''' </summary>
    Private Sub AddFileNodes(ByVal RootNode As UltraTreeNode, ByVal BaseRef As String, ByRef Params As ArrayList)

        Dim dtrRow As DataRow

        Try
            Dim oSoftware As New DataTable

            ' Items 2 and 3 are concatenated without quotes, so they must be numeric text;
            ' RefreshDictionary defaults them to "0" for that reason.
            If Params.Count < 4 Then
                Trace.WriteLine("frmMain.AddFileNodes Failed to get ref")
                Return
            End If

            Dim sSQL As String
            sSQL = "SELECT DISTINCT Asset.AssetID, Asset.AID, Asset.NetworkAudit" & _
                " FROM Asset INNER JOIN Win32FilesFound ON Asset.AID = Win32FilesFound.AID" & _
                " WHERE (((Win32FilesFound.Win32FilesFoundFileName)='" & CType(Params.Item(1), String).Replace("'", "''") & "')" & _
                " AND ((Win32FilesFound.Win32FilesFoundSize)=" & CType(Params.Item(2), String) & ")" & _
                " AND ((Win32FilesFound.Win32FilesFoundMagic)=" & CType(Params.Item(3), String) & "));"

            m_db.FillDataTable(sSQL, oSoftware)

            Dim loop1 As Int32
            loop1 = 0
            ' Rows map to children in query order, each keyed BaseRef plus a running index.
            For Each dtrRow In oSoftware.Rows
                Dim sRef As String

                sRef = BaseRef & "." & loop1

                Dim iNetScan As Int32
                iNetScan = GetRowInteger(dtrRow, "NetworkAudit", 0, True)

                Dim nNode As UltraTreeNode
                nNode = RootNode.Nodes.Add(sRef, CStr(dtrRow(0)))

                ' The image index is 3 when GetRowInteger returns a NetworkAudit value above 0 and
                ' 4 otherwise, the same rule as in the other Add methods.
                nNode.Tag = "B" & CType(dtrRow(1), Int32)

                If iNetScan > 0 Then
                    nNode.Override.NodeAppearance.Image = 3
                Else
                    nNode.Override.NodeAppearance.Image = 4
                End If

                loop1 += 1
            Next dtrRow

        Catch ex As Exception
            LogError("frmMain.AddFileNodes", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the machines whose Win32_RegisteredPackage rows match the name, creator and version in
    ''' an "R" tag.
    ''' </summary>
    Private Sub AddRegNodes(ByVal RootNode As UltraTreeNode, ByVal BaseRef As String, ByRef Params As ArrayList)

        Dim dtrRow As DataRow

        Try
            Dim oSoftware As New DataTable

            If Params.Count <> 4 Then
                Trace.WriteLine("frmMain.AddRegNodes Failed to get params")
                Return
            End If

            Dim sSQL As String
            sSQL = "SELECT DISTINCT Asset.AssetID, Asset.AID, Asset.NetworkAudit FROM Asset INNER JOIN Win32_RegisteredPackage ON Asset.AID = Win32_RegisteredPackage.AID WHERE Win32_RegisteredPackage.RegisteredName='" & _
                    CType(Params.Item(1), String).Replace("'", "''") & "' "

            ' An empty creator matches rows where Creator is null or blank, because
            ' RefreshDictionary turned null creators into empty strings.
            If CType(Params.Item(2), String).Length > 0 Then
                sSQL &= "AND Win32_RegisteredPackage.Creator='" & CType(Params.Item(2), String).Replace("'", "''") & "' "
            Else
                sSQL &= "AND (Win32_RegisteredPackage.Creator is null OR Win32_RegisteredPackage.Creator = '') "
            End If

            ' The version follows the same rule, so a package listed without a version finds
            ' machines whose Version is null or blank.
            If CType(Params.Item(3), String).Length > 0 Then
                sSQL &= "AND Win32_RegisteredPackage.Version='" & CType(Params.Item(3), String).Replace("'", "''") & "' "
            Else
                sSQL &= "AND (Win32_RegisteredPackage.Version is null or Win32_RegisteredPackage.Version = '') "
            End If

            m_db.FillDataTable(sSQL, oSoftware)

            Dim loop1 As Int32
            loop1 = 0
            For Each dtrRow In oSoftware.Rows
                Dim sRef As String

                sRef = BaseRef & "." & loop1

                Dim iNetScan As Int32
                iNetScan = GetRowInteger(dtrRow, "NetworkAudit", 0, True)

                Dim nNode As UltraTreeNode
                nNode = RootNode.Nodes.Add(sRef, CStr(dtrRow(0)))

                nNode.Tag = "B" & CInt(dtrRow(1))

                If iNetScan > 0 Then
                    nNode.Override.NodeAppearance.Image = 3
                Else
                    nNode.Override.NodeAppearance.Image = 4
                End If

                loop1 += 1
            Next dtrRow

        Catch ex As Exception
            LogError("frmMain.AddRegNodes", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one child per machine AID returned by GenSoftwareLicenseTotal for the licence, taking
    ''' each label from m_dtTreeAsset.
    ''' </summary>
    Private Sub AddAssetNodes(ByVal RootNode As UltraTreeNode, ByVal BaseRef As String, ByVal LicID As Int32)

        Try
            Trace.WriteLine("frmMain.AddAssetNodes LicID " & LicID)

            ' Repeats the caller's guard, so direct calls also load only once.
            If RootNode.Nodes.Count > 0 Then Return

            Dim oNodes As ArrayList
            oNodes = GenSoftwareLicenseTotal(LicID)

            Dim loop1 As Int32
            loop1 = 0
            Dim AID As Int32
            For Each AID In oNodes
                Dim sRef As String
                sRef = BaseRef & "." & loop1

                Dim sql() As DataRow
                ' AID is an Int32, so the filter "AID=42" compares numbers and needs no quoting.
                sql = m_dtTreeAsset.Select("AID=" & AID)

                If sql.Length > 0 Then
                    Dim dtrRow As DataRow
                    dtrRow = sql(0)

                    Dim iNetScan As Int32
                    iNetScan = GetRowInteger(dtrRow, "NetworkAudit", 0, True)

                    Dim nNode As UltraTreeNode
                    nNode = RootNode.Nodes.Add(sRef, CStr(dtrRow(0)))

                    nNode.Tag = "B" & AID.ToString

                    If iNetScan > 0 Then
                        nNode.Override.NodeAppearance.Image = 3
                    Else
                        nNode.Override.NodeAppearance.Image = 4
                    End If

                    ' loop1 only advances when a row was found, so AIDs missing from m_dtTreeAsset
                    ' leave no gaps in the child keys.
                    loop1 += 1
                End If
            Next AID

        Catch ex As Exception
            LogError("frmMain.AddAssetNodes", ex, False)
        End Try
    End Sub

End Class
