Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region 

    ''' <summary>
    ''' Lists Win32 assets with their manufacturer, model, OS serial number, OS caption and service
    ''' version. The list is limited to the node's group when the node is a NodeComputerType.
    ''' Returns True only when RunQuery returns an empty string.
    ''' </summary>
    Private Function Win32ComputerRecords(ByVal Node As UltraTreeNode) As Boolean
        Trace.WriteLine("frmMain.Win32ComputerRecords")
        Dim SQL As String
        Dim Ans As String
        Dim GroupID As Integer
        Dim NodeComp As NodeComputerType
        Try
            ' Set before any work, so an exception caught below leaves the result False. Every
            ' report function here follows the same pattern.
            Win32ComputerRecords = False
            'Report title
            SQL = "##TITLE#" & vbNewLine
            ' The title is the clicked node's text exactly as it appears in the tree.
            SQL = SQL & Node.Text & vbNewLine

            ' The report script is a run of marker lines, each followed by its value line. The
            ' ##SQL# marker comes last and is followed by the query text.
            SQL = SQL & "##VERTICAL##" & vbNewLine
            SQL = SQL & "False" & vbNewLine
            SQL = SQL & "##SQL#" & vbNewLine

            ' The LEFT JOINs keep Win32 assets that have no system row or OS row; those columns
            ' come back Null.
            SQL = SQL & "SELECT Asset.[AssetID], Win32_ComputerSystem.[PC_Manufacturer] AS Manufacturer, " & _
                "Win32_ComputerSystem.[PC_Model] AS Model, Win32_OperatingSystem.[SerialNumber] AS SerialNumber, " & _
                "Win32_OperatingSystem.[Caption] AS OperatingSystem, Win32_OperatingSystem.[CSDVersion] AS Version " & _
                "FROM (((Asset LEFT JOIN Admin ON Admin.AID = Asset.AID) " & _
                "LEFT JOIN Win32_ComputerSystem ON Win32_ComputerSystem.AID = Asset.AID) " & _
                "LEFT JOIN Win32_OperatingSystem ON Win32_OperatingSystem.AID = Asset.AID) WHERE Asset.AssetType = 'Win32'"
            ' For a group node, a clause such as "(Asset.[AID] = 3 OR Asset.[AID] = 7 )" is
            ' appended with AND. Any other node type lists every Win32 asset.
            If TypeOf Node Is NodeComputerType Then
                NodeComp = CType(Node, NodeComputerType)
                SQL = SQL & String.Format(" AND {0}", GroupAssetsWhereClause(NodeComp.GroupID))
            End If

            ' An empty answer means success. Any other text is treated as the failure message and
            ' traced.
            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                Win32ComputerRecords = True
            Else
                Trace.WriteLine("frmMain.Win32ComputerRecords Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.Win32ComputerRecords", e, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds an OR chain over the group's AIDs. For the list {3, 7}: the first pass adds
    ''' "Asset.[AID] = 3 ", then "OR " because 1 &lt; 2; the second pass adds "Asset.[AID] = 7 "
    ''' with no OR. The result is "(Asset.[AID] = 3 OR Asset.[AID] = 7 )".
    ''' </summary>
    Private Function GroupAssetsWhereClause(ByVal GroupID As Integer) As String
        Dim lAID As Integer
        Dim Assets As New ArrayList
        Dim ix As Integer = 0
        Dim SQL As String = "("
        ' Replaces the empty list created in the declaration. Each element must convert with CInt.
        Assets = GroupAssetsList(GroupID, False)
        If Assets.Count > 0 Then
            While ix < Assets.Count
                lAID = CInt(Assets(ix))
                SQL = SQL & String.Format("Asset.[AID] = {0} ", lAID)
                ix = ix + 1
                If ix < Assets.Count Then
                    SQL = SQL & "OR "
                End If
            End While
            SQL = SQL & ")"
        Else
            ' An empty group still yields a well-formed condition, on AID -1, rather than "()".
            ' This keeps the caller's "AND ..." valid SQL.
            SQL = "(Asset.[AID] = -1)"
        End If

        Return SQL

    End Function

    ''' <summary>
    ''' Counts assets by AssetType. The title shows a total that comes either from the active
    ''' group's asset list or from the database-wide asset total.
    ''' </summary>
    Private Function ComputerRecords(ByVal Node As UltraTreeNode) As Boolean
        Trace.WriteLine("frmMain.ComputerRecords")
        Dim SQL As String
        Dim Ans As String
        Dim NodeCompRec As NodeComputerRecords
        Dim Assets As New ArrayList
        Dim nCount As Integer
        Try
            ComputerRecords = False
            'Report title
            SQL = "##TITLE#" & vbNewLine

            ' The count depends on the tree's active node, not on the Node argument.
            If TypeOf UltraTree1.ActiveNode Is NodeComputerRecords Then
                NodeCompRec = CType(UltraTree1.ActiveNode, NodeComputerRecords)
                ' Only the number of items in the group's asset list is used.
                Assets = GroupAssetsList(NodeCompRec.GroupID, False)
                nCount = Assets.Count
            Else
                ' Outside a group, the total also refreshes the caption of nNodeComp, so the tree
                ' and the title show the same number.
                nCount = UpdateAssetTotal(m_db)
                nNodeComp.Text = "Computer records ( " & nCount & " )"
            End If
            SQL = SQL & "Computer records ( " & nCount & " )" & vbNewLine

            SQL = SQL & "##VERTICAL##" & vbNewLine
            SQL = SQL & "False" & vbNewLine
            SQL = SQL & "##SQL#" & vbNewLine
            ' The query always counts every asset by type, whichever branch set the title count.
            SQL = SQL & "SELECT Asset.[AssetType] AS [Asset type], COUNT(*) as Total FROM Asset "
            SQL = SQL & "GROUP BY AssetType"
            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                ComputerRecords = True
            Else
                Trace.WriteLine("frmMain.ComputerRecords Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.ComputerRecords", e, False)
        End Try
    End Function

    ''' <summary>
    ''' Summarises registry-detected software as one row per distinct name, version and creator,
    ''' with a count of matching rows.
    ''' </summary>
    Private Function GenSoftwareRegistryReport() As Boolean
        Trace.WriteLine("frmMain.GenSoftwareRegistryReport")
        Dim SQL As String
        Dim Ans As String
        Dim Caption As String
        Dim ReportNode As UltraTreeNode
        Try

            GenSoftwareRegistryReport = False

            Caption = cSoftwareRegistry
            ' A RegMatch node in the tree overrides the default caption with its current text.
            ReportNode = UltraTree1.GetNodeByKey("RegMatch")
            If Not ReportNode Is Nothing Then
                Caption = ReportNode.Text
            End If

            'Report title
            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & Caption & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            ' There is no ##VERTICAL# marker, so this script sends only a title and SQL.
            SQL = SQL & " SELECT DISTINCT RegisteredName AS [Registered Name], Version, " & _
                        "Creator, count(*) AS Total FROM Win32_RegisteredPackage GROUP BY " & _
                        "RegisteredName, Version, Creator ORDER BY RegisteredName, Version, Creator"
            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenSoftwareRegistryReport = True
            Else
                Trace.WriteLine("frmMain.GenSoftwareRegistryReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenSoftwareRegistryReport", e, False)
        End Try
    End Function

    ''' <summary>
    ''' Summarises file-matched software packages as one row per package, major version, minor
    ''' version and company, with a count. Package names are handed over for EnDeCrypt and then
    ''' sorting.
    ''' </summary>
    Private Function GenSoftwareFileMatchReport() As Boolean
        Trace.WriteLine("frmMain.GenSoftwareFileMatchReport")
        Dim SQL As String
        Dim Ans As String
        Dim Caption As String
        Dim ReportNode As UltraTreeNode
        Try

            GenSoftwareFileMatchReport = False

            Caption = cSoftwareFileMatch
            ReportNode = UltraTree1.GetNodeByKey("FileMatch")
            If Not ReportNode Is Nothing Then
                Caption = ReportNode.Text
            End If

            'Report title
            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & Caption & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            ' Grouping is done on the stored CryPackage values, and there is no ORDER BY. The
            ' ordering is requested through the operations that follow.
            SQL = SQL & "SELECT SWPackageAndWin32FoundFiles.CryPackage AS [Package Name], " & _
                  "SWPackageAndWin32FoundFiles.MajorVersion AS [Major Version], SWPackageAndWin32FoundFiles.MinorVersion AS [Minor Version], " & _
                  "SWPackageAndWin32FoundFiles.Company AS Company, Count(*) AS Total " & _
                  "FROM SWPackageAndWin32FoundFiles " & _
                  "GROUP BY SWPackageAndWin32FoundFiles.CryPackage, " & _
                  " SWPackageAndWin32FoundFiles.MajorVersion, SWPackageAndWin32FoundFiles.MinorVersion, " & _
                  "SWPackageAndWin32FoundFiles.Company " & vbNewLine

            'Decrypt field
            SQL = SQL & "##OPERATION#" & vbNewLine
            ' An operation block names the target column, which must match the "Package Name"
            ' alias above, and then the operation.
            SQL = SQL & "Package Name" & vbNewLine
            SQL = SQL & "EnDeCrypt" & vbNewLine

            'Sort report
            SQL = SQL & "##OPERATION#" & vbNewLine
            SQL = SQL & "Package Name" & vbNewLine
            SQL = SQL & "Sort" & vbNewLine

            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenSoftwareFileMatchReport = True
            Else
                Trace.WriteLine("frmMain.GenSoftwareFileMatchReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenSoftwareFileMatchReport", e, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds a two-row table of software dictionary sizes. The counts come from the tree, not from
    ''' the database.
    ''' </summary>
    Private Function GenSoftwareDictReport() As Boolean
        Trace.WriteLine("frmMain.GenSoftwareDictReport")
        Dim SQL As String
        Dim Ans As String
        Dim ReportNode As UltraTreeNode
        Dim FileMatchCount As Integer = 0
        Dim RegistryCount As Integer = 0

        Try
            GenSoftwareDictReport = False

            'Get the number of signatures
            ReportNode = UltraTree1.GetNodeByKey("FileMatch")
            If Not ReportNode Is Nothing Then
                ' The file-match count is the number of child nodes under FileMatch. If the node
                ' is absent, the count stays 0.
                FileMatchCount = ReportNode.Nodes.Count
            End If

            ReportNode = UltraTree1.GetNodeByKey("RegMatch")
            If Not ReportNode Is Nothing Then
                RegistryCount = ReportNode.Nodes.Count
            End If

            'Report title
            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & "Software dictionary records" & vbNewLine

            'List vertically
            SQL = SQL & "##VERTICAL#" & vbNewLine
            SQL = SQL & "false" & vbNewLine

            'List on one table
            SQL = SQL & "##ONETABLE#" & vbNewLine
            ' Asks for both SELECTs to be shown as a single table.
            SQL = SQL & "true" & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            ' Each SELECT returns the same constant row once per Asset row, and UNION removes the
            ' duplicates, leaving one row each. If Asset is empty, both rows disappear.
            SQL = SQL & "SELECT 'Software - file match' AS [Software dictionary], " & FileMatchCount & " AS [Total] " & _
                        "FROM Asset" & vbNewLine
            SQL = SQL & "UNION " & vbNewLine
            SQL = SQL & "SELECT 'Software - registry' AS [Software dictionary], " & RegistryCount & " AS [Total] " & _
                        "FROM Asset" & vbNewLine
            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenSoftwareDictReport = True
            Else
                Trace.WriteLine("frmMain.GenSoftwareDictReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenSoftwareDictReport", e, False)
        End Try
    End Function

    'Report on which computers in a workgroup/domain
    Private Function GenWorkGroupReport(ByVal DomainName As String) As Boolean
        ' Lists the asset ID, registered user and computer name of every machine whose recorded
        ' domain or workgroup equals DomainName.
        Trace.WriteLine("frmMain.GenWorkGroupReport")
        Dim SQL As String
        Dim Ans As String
        Try
            GenWorkGroupReport = False
            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & "Workgroup / Domain" & vbNewLine

            SQL = SQL & "##VERTICAL#" & vbNewLine
            SQL = SQL & "false" & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            ' The filter is on the joined Win32_ComputerSystem, so assets with no system row never
            ' appear. Single quotes are doubled, so a name containing an apostrophe stays inside
            ' the literal.
            SQL = SQL & "SELECT DISTINCT Asset.[AssetID] AS [Asset ID], " & _
                "Win32_OperatingSystem.[RegisteredUser] AS [Registered User], " & _
                "Win32_ComputerSystem.[PC_Name] AS [Computer Name] " & vbNewLine & _
                "FROM ((Asset LEFT JOIN Win32_OperatingSystem ON Win32_OperatingSystem.AID = Asset.AID) " & vbNewLine & _
                "LEFT JOIN Win32_ComputerSystem ON Win32_ComputerSystem.AID = Asset.AID) " & vbNewLine & _
                "WHERE Win32_ComputerSystem.[PC_Domain] = '" & DomainName.Replace("'", "''") & "' " & vbNewLine & _
                "ORDER BY 1,2,3"

            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenWorkGroupReport = True
            Else
                Trace.WriteLine("frmMain.GenWorkGroupReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenWorkGroupReport", e, False)
        End Try
    End Function

    ''' <summary>
    ''' Counts OS rows per caption, one line per distinct caption.
    ''' </summary>
    Private Function GenOperatingSystemSummaryReport() As Boolean
        Trace.WriteLine("frmMain.GenOperatingSystemSummaryReport")
        Dim SQL As String
        Dim Ans As String
        Try
            GenOperatingSystemSummaryReport = False
            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & "Operating summary report" & vbNewLine

            SQL = SQL & "##VERTICAL#" & vbNewLine
            SQL = SQL & "false" & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            ' Rows with a Null caption form their own group. ORDER BY 1 sorts by caption.
            SQL = SQL & "SELECT Caption AS [Operating system description], COUNT(*) AS [Total] " & _
                "FROM Win32_OperatingSystem " & _
                "GROUP BY Caption ORDER BY 1"

            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenOperatingSystemSummaryReport = True
            Else
                Trace.WriteLine("frmMain.GenOperatingSystemSummaryReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenOperatingSystemSummaryReport", e, False)
        End Try
    End Function

    ''' <summary>
    ''' Counts serial numbers for one OS caption. The caption comes from tree text that may carry a
    ''' count suffix.
    ''' </summary>
    Private Function GenOperatingSystemReport(ByVal OS As String) As Boolean
        Trace.WriteLine("frmMain.GenOperatingSystemReport")
        Dim SQL As String
        Dim Ans As String
        Dim Idx As Integer
        Try
            GenOperatingSystemReport = False
            ' Removes the last " ( n )" suffix: "Caption text ( 12 )" becomes "Caption text".
            ' Using LastIndexOf keeps any earlier " ( " inside the caption.
            Idx = OS.LastIndexOf(" ( ")
            If Idx >= 0 Then
                OS = OS.Substring(0, Idx)
            End If
            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & OS & vbNewLine

            SQL = SQL & "##VERTICAL#" & vbNewLine
            SQL = SQL & "false" & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            ' The stripped caption must match Win32_OperatingSystem.Caption exactly, or the report
            ' comes back empty.
            SQL = SQL & "SELECT SerialNumber AS [Serial Number], " & _
                "COUNT(*) AS [Total] FROM Win32_OperatingSystem " & _
                "WHERE Caption = '" & OS.Replace("'", "''") & "' " & _
                "GROUP BY SerialNumber ORDER BY 1"

            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenOperatingSystemReport = True
            Else
                Trace.WriteLine("frmMain.GenOperatingSystemReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenOperatingSystemReport", e, False)
        End Try
    End Function

    ''' <summary>
    ''' Lists the machines whose OS has the serial number Ref. OS is the serial node's tree text, which
    ''' becomes the title with its count suffix; the caption is shown as a column, since the same serial
    ''' can be reported under more than one OS caption.
    ''' </summary>
    Private Function GenOperatingSerialNumReport(ByVal OS As String, ByVal Ref As String) As Boolean
        Trace.WriteLine("frmMain.GenOperatingSerialNumReport")
        Dim SQL As String
        Dim Ans As String
        Try
            GenOperatingSerialNumReport = False

            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & OS & vbNewLine

            SQL = SQL & "##VERTICAL#" & vbNewLine
            SQL = SQL & "false" & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            ' Ref is the serial number from the node tag; its quotes are doubled so it stays
            ' inside the literal.
            SQL = SQL & "SELECT DISTINCT Asset.[AssetID] AS [Asset ID], " & _
                "Win32_OperatingSystem.[RegisteredUser] AS [Registered User], " & _
                "Win32_ComputerSystem.[PC_Domain] AS [Domain Name], " & _
                "Win32_ComputerSystem.[PC_Name] AS [Computer Name], " & _
                "Win32_OperatingSystem.[Caption] AS [Operating system] " & vbNewLine & _
                "FROM ((Asset LEFT JOIN Win32_OperatingSystem ON Win32_OperatingSystem.AID = Asset.AID) " & vbNewLine & _
                "LEFT JOIN Win32_ComputerSystem ON Win32_ComputerSystem.AID = Asset.AID) " & vbNewLine & _
                "WHERE Win32_OperatingSystem.[SerialNumber] = '" & Ref.Replace("'", "''") & "' " & vbNewLine & _
                "ORDER BY 1,2,3,4"

            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenOperatingSerialNumReport = True
            Else
                Trace.WriteLine("frmMain.GenOperatingSerialNumReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenOperatingSerialNumReport", e, False)
        End Try
    End Function

    'Software matching files report for this package
    Private Function GenSoftwareFileMatchReport(ByVal al As System.Collections.ArrayList, _
                        ByVal TreeNode As UltraTreeNode) As Boolean
        ' Per-signature report. It looks up the package that owns the signature to build the
        ' title, then lists the computers where a file with the same name, size and magic value
        ' was found.
        Trace.WriteLine("frmMain.GenSoftwareFileMatchReport")
        Dim FileName, SQL As String
        Dim Magic As String
        Dim Size As String
        Dim Ans As String
        Dim AID As Integer
        Dim dr As DataRow
        Dim dt As DataTable
        Dim Description, Version, Revision, Company As String
        Try
            GenSoftwareFileMatchReport = False

            ' The list must hold at least five items, because indexes 1 to 4 are read below and
            ' index 0 is not used here. A shorter list returns False without querying.
            If al Is Nothing OrElse al.Count < 5 Then
                Trace.WriteLine("frmMain.GenSoftwareFileMatchReport Arg count wrong!")
                Exit Function
            End If

            AID = CType(al.Item(4), Integer)

            dt = New DataTable
            ' Index 4 is the package's AID. It is spliced in as a number.
            SQL = "SELECT CryPackage, MajorVersion, MinorVersion, Company FROM SWPackage" & _
                   " WHERE AID = " & AID
            m_db.FillDataTable(SQL, dt)

            If dt.Rows.Count = 0 Then
                Trace.WriteLine("frmMain.GenSoftwareFileMatchReport Failed to find Package")
                Exit Function
            End If

            ' Only the first matching package row is used.
            dr = dt.Rows(0)

            ' A Null column becomes an empty string, which drops that part from the title below.
            If dr.IsNull(0) Then
                Description = ""
            Else
                ' The stored package name goes through EnDeCrypt before it is shown.
                Description = EnDeCrypt(CType(dr.Item(0), String))
            End If
            If dr.IsNull(1) Then
                Version = ""
            Else
                Version = CType(dr.Item(1), String)
            End If
            If dr.IsNull(2) Then
                Revision = ""
            Else
                Revision = CType(dr.Item(2), String)
            End If
            If dr.IsNull(3) Then
                Company = ""
            Else
                Company = CType(dr.Item(3), String)
            End If
            ' With Description "Pkg", Company "Acme", Version "2", Revision "1" and three child
            ' nodes, the title is "Pkg From 'Acme' Version 2 1 ( 3 )". Revision is added only when
            ' Version is present.
            Ans = Description
            If Company.Length > 0 Then
                Ans = Ans & " From '" & Company & "'"
            End If
            If Version.Length > 0 Then
                Ans = Ans & " Version " & Version
                If Revision.Length > 0 Then
                    Ans = Ans & " " & Revision
                End If
            End If

            ' The count suffix is the number of child nodes under TreeNode, not the number of
            ' query rows.
            Ans = Ans & " ( " & TreeNode.Nodes.Count & " )"


            ' Items 1 to 3 are the file name, size and magic value of the signature.
            FileName = CType(al.Item(1), String)    'Win32FilesFoundFileName
            Size = CType(al.Item(2), String)        'Win32FilesFoundSize
            Magic = CType(al.Item(3), String)       'Win32FilesFoundMagic

            'Report title
            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & Ans & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            ' Size and Magic go in unquoted, so they must already be numeric text for the query to
            ' parse. Only the file name has its quotes doubled.
            SQL = SQL & "SELECT DISTINCT Asset.[AssetID] AS [Asset ID], " & _
                "Win32_OperatingSystem.[RegisteredUser] AS [Registered User], " & _
                "Win32_ComputerSystem.[PC_Domain] AS [Domain Name], " & _
                "Win32_ComputerSystem.[PC_Name] AS [Computer Name] " & vbNewLine & _
                "FROM (((Asset LEFT JOIN Win32_OperatingSystem ON Win32_OperatingSystem.AID = Asset.AID) " & vbNewLine & _
                "LEFT JOIN Win32_ComputerSystem ON Win32_ComputerSystem.AID = Asset.AID) " & vbNewLine & _
                "LEFT JOIN Win32FilesFound ON Win32FilesFound.AID = Asset.AID) " & vbNewLine & _
                "WHERE Win32FilesFound.Win32FilesFoundFileName='" & FileName.Replace("'", "''") & _
                "' AND Win32FilesFound.Win32FilesFoundSize=" & Size & _
                " AND Win32FilesFound.Win32FilesFoundMagic=" & Magic & _
                " ORDER BY 1,2,3,4"

            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenSoftwareFileMatchReport = True
            Else
                Trace.WriteLine("frmMain.GenSoftwareFileMatchReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenSoftwareFileMatchReport", e, False)
        End Try
    End Function

    'Software registry report for this package
    Private Function GenSoftwareRegReport(ByVal al As System.Collections.ArrayList, _
                        ByVal TreeNode As UltraTreeNode) As Boolean
        ' Per-package report for a registry node. The tag list holds "R", the registered name,
        ' the creator and the version, and the report lists the computers where that package is
        ' registered, matched the same way as AddRegNodes.
        Trace.WriteLine("frmMain.GenSoftwareRegReport")
        Dim Name, Creator, Version As String
        Dim SQL As String
        Dim Ans As String
        Try
            GenSoftwareRegReport = False

            ' Exactly four items, as AddRegNodes requires.
            If al Is Nothing OrElse al.Count <> 4 Then
                Trace.WriteLine("frmMain.GenSoftwareRegReport Arg count wrong!")
                Exit Function
            End If

            Name = CType(al.Item(1), String)
            Creator = CType(al.Item(2), String)
            Version = CType(al.Item(3), String)

            ' With Name "Pkg", Creator "Acme", Version "2.1" and three child nodes, the title is
            ' "Pkg From 'Acme' Version 2.1 ( 3 )".
            Ans = Name
            If Creator.Length > 0 Then
                Ans = Ans & " From '" & Creator & "'"
            End If
            If Version.Length > 0 Then
                Ans = Ans & " Version " & Version
            End If
            Ans = Ans & " ( " & TreeNode.Nodes.Count & " )"

            'Report title
            SQL = "##TITLE#" & vbNewLine
            SQL = SQL & Ans & vbNewLine

            SQL = SQL & "##SQL#" & vbNewLine
            SQL = SQL & "SELECT DISTINCT Asset.[AssetID] AS [Asset ID], " & _
                "Win32_OperatingSystem.[RegisteredUser] AS [Registered User], " & _
                "Win32_ComputerSystem.[PC_Domain] AS [Domain Name], " & _
                "Win32_ComputerSystem.[PC_Name] AS [Computer Name] " & vbNewLine & _
                "FROM (((Asset LEFT JOIN Win32_OperatingSystem ON Win32_OperatingSystem.AID = Asset.AID) " & vbNewLine & _
                "LEFT JOIN Win32_ComputerSystem ON Win32_ComputerSystem.AID = Asset.AID) " & vbNewLine & _
                "LEFT JOIN Win32_RegisteredPackage ON Win32_RegisteredPackage.AID = Asset.AID) " & vbNewLine & _
                "WHERE Win32_RegisteredPackage.RegisteredName='" & Name.Replace("'", "''") & "' "

            ' An empty creator or version matches null or blank values, as in AddRegNodes.
            If Creator.Length > 0 Then
                SQL = SQL & "AND Win32_RegisteredPackage.Creator='" & Creator.Replace("'", "''") & "' "
            Else
                SQL = SQL & "AND (Win32_RegisteredPackage.Creator is null OR Win32_RegisteredPackage.Creator = '') "
            End If
            If Version.Length > 0 Then
                SQL = SQL & "AND Win32_RegisteredPackage.Version='" & Version.Replace("'", "''") & "' "
            Else
                SQL = SQL & "AND (Win32_RegisteredPackage.Version is null or Win32_RegisteredPackage.Version = '') "
            End If
            SQL = SQL & vbNewLine & "ORDER BY 1,2,3,4"

            Ans = RunQuery(SQL, False, True)
            If Ans.Length = 0 Then
                GenSoftwareRegReport = True
            Else
                Trace.WriteLine("frmMain.GenSoftwareRegReport Query failed '" & Ans & "'")
            End If
        Catch e As Exception
            LogError("frmMain.GenSoftwareRegReport", e, False)
        End Try
    End Function

    ''' <summary>
    ''' Turns the main menus, print tools, tree and explorer bar on or off together. When turning
    ''' them off, it also hides the three content views.
    ''' </summary>
    Private Sub EnableMenus(ByVal Enable As Boolean)
        Trace.WriteLine("frmMain.EnableMenus " & Enable.ToString())
        Try
            'Turn off the menu toolbars..
            With UltraToolbarsManager1
                .Tools.Item("ID_Edit").SharedProps.Enabled = Enable
                .Tools.Item("ID_View").SharedProps.Enabled = Enable
                .Tools.Item("ID_Reports").SharedProps.Enabled = Enable
                .Tools.Item("ID_Tools").SharedProps.Enabled = Enable
                .Tools.Item("ID_Help").SharedProps.Enabled = Enable

                .Tools.Item("ID_Print").SharedProps.Enabled = Enable
                .Tools.Item("ID_PageSetup").SharedProps.Enabled = Enable
                .Tools.Item("ID_PrintPreview").SharedProps.Enabled = Enable

                ' The button bar is hidden rather than disabled.
                .Toolbars.Item("ButtonBar").Visible = Enable

            End With

            UltraTree1.Enabled = Enable
            UltraExplorerBar1.Enabled = Enable

            ' Re-enabling hands the display to SetDefaultBackGround and does not restore the views
            ' hidden below.
            If Enable Then
                SetDefaultBackGround()
            Else
                lblContextMessage.Visible = False
                AxWebBrowser1.Visible = False
                UltraGrid1.Visible = False
            End If

        Catch e As Exception
            LogError("frmMain.EnableMenus", e, False)
        End Try
    End Sub

    ''' <summary>
    ''' Purges old login records when the user option is on. The age limit comes from the user's
    ''' settings.
    ''' </summary>
    Private Sub DeleteLoginRecords()
        Dim SQL As String
        Dim nDays As Integer
        Dim dDate As Date
        Try
            If UserSettings.Option_DeleteLoginRecords Then
                nDays = UserSettings.Option_DeleteLoginOlderThan

                ' The cutoff is the current local time minus nDays days, and the test is <=. With
                ' 30, a record exactly 30 days old is also deleted. With 0, every record up to now
                ' is deleted.
                SQL = "DELETE FROM Win32_Logins WHERE ProfileDateTime <= "
                dDate = Date.Now
                dDate = dDate.AddDays(nDays * -1)
                ' SQLDateFormat turns the cutoff into a date literal suited to m_db.
                SQL = SQL & SQLDateFormat(m_db, dDate)
                Trace.WriteLine("frmMain.DeleteLoginRecords '" & SQL & "'")
                ' The return value is not used here. The window handle and the SQLCmdComplete
                ' address are passed along with the statement.
                m_db.ExecuteNonQuery(m_hWnd, SQL, AddressOf SQLCmdComplete, "Dummy", Nothing, Nothing, Nothing, Nothing)
            End If
        Catch e As Exception
            LogError("frmMain.DeleteLoginRecords", e, False)
        End Try
    End Sub


    ''' <summary>
    ''' Only writes the error type, the text and, when present, the row and column positions to the
    ''' trace. The event arguments are left unchanged.
    ''' </summary>
    Private Sub UltraGrid1_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles UltraGrid1.Error
        Try
            Trace.WriteLine("frmMain.UltraGrid1_Error ErrorType " & e.ErrorType.ToString)
            Trace.WriteLine("frmMain.UltraGrid1_Error ErrorText " & e.ErrorText)
            Dim dd As DataErrorInfo
            dd = e.DataErrorInfo
            ' Data error details exist only for some errors, so the row and cell are reported only
            ' when they are present.
            If Not dd Is Nothing Then
                If dd.Cell Is Nothing Then
                    Trace.WriteLine("frmMain.UltraGrid1_Error Row " & dd.Row.Index)
                Else
                    Trace.WriteLine("frmMain.UltraGrid1_Error Row " & dd.Row.Index & _
                            " Cell " & dd.Cell.Column.Index)
                End If
            End If
        Catch ex As Exception
            LogError("frmMain.UltraGrid1_Error", ex, False)
        End Try
    End Sub

End Class
