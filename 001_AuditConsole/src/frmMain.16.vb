Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinExplorerBar
Imports System.Data.OleDb
Imports AuditConsole.Utils
Imports System.Text.RegularExpressions

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    'CR11


#Region " Asset software licenses query code "

	'CR12146 Track the number of software licenses
	Private Function GenSoftwareLicenseTotal(ByVal LicID As Integer) As ArrayList
		' Builds the set of distinct AIDs that the licence's mapper rules match. It runs one
		' lookup query per LicenseMapperDetails row and pools the results, so the count of the
		' returned list is the number of installations found for the licence. Both report builders
		' below call it to get that count.
		Const PROCNAME As String = "frmMain.GenSoftwareLicenseTotal"

		Trace.WriteLine("frmMain.GenSoftwareLicenseTotal")
		'Note this function returns a list of AIDs as it is impossible in Access to union
		'select statements to get a unique table of AIDs and AssetIDs

		Try

			'Default empty asset list
			GenSoftwareLicenseTotal = New ArrayList

			' Rules are read in RowID order. Value1 to Value4 mean different things for each
			' mapper type, as the cases below show.
			Dim sSQL As String = _
				"SELECT RowID, LicID, MapperType, Message, Value1, Value2, Value3, Value4 " & _
				"FROM LicenseMapperDetails " & _
				"WHERE LicID = " & LicID & " " & _
				"ORDER BY RowID"
			Dim dt As New DataTable
			' An empty table means the licence has no rules, so the loop is skipped and the empty
			' list made above is returned.
			m_db.FillDataTable(sSQL, dt)

			Dim dr As DataRow
            For Each dr In dt.Rows
                ' The mapper type is stored as text in the third column and matched against the
                ' enum member names, so the stored text must equal a name such as Registry_match
                ' exactly. Any other text becomes Unknown.
                Dim sMapperType As String = CStr(dr.Item(2))
                Dim eMapperType As Utils.LicenseMapperType

                Select Case sMapperType
                    Case Utils.LicenseMapperType.AssetID.ToString
                        eMapperType = Utils.LicenseMapperType.AssetID
                    Case Utils.LicenseMapperType.File_match.ToString
                        eMapperType = Utils.LicenseMapperType.File_match
                    Case Utils.LicenseMapperType.Operating_system.ToString
                        eMapperType = Utils.LicenseMapperType.Operating_system
                    Case Utils.LicenseMapperType.Registry_match.ToString
                        eMapperType = Utils.LicenseMapperType.Registry_match
                    Case Utils.LicenseMapperType.Serial_number.ToString
                        eMapperType = Utils.LicenseMapperType.Serial_number
                    Case Else
                        eMapperType = Utils.LicenseMapperType.Unknown
                End Select

                'Assign a query to find the asset or assets (most know situation is where a delivered asset has
                'got mapped onto a detected asset see CR19070)
                sSQL = ""

                'Set values if any (may be zero length string
                Dim sValue1 As String = GetRowString(dr, "Value1")
                Dim sValue2 As String = GetRowString(dr, "Value2")
                Dim sValue3 As String = GetRowString(dr, "Value3")
                Dim sValue4 As String = GetRowString(dr, "Value4")

                ' Each case builds a query that returns AssetID and AID for the matching assets.
                ' Every text value has its single quotes doubled, so a value such as O'Neil stays
                ' inside its SQL string literal.
                Select Case eMapperType

                    'Simplest case is where a specific asset has been manually matched
                    'Secong simplest case is where an asset has been mapped using AssetID
                    Case Utils.LicenseMapperType.AssetID
                        ' Value1 holds the AssetID of one specific asset, so this rule matches at
                        ' most the Admin rows with that AssetID.
                        sSQL = "SELECT AssetID, AID FROM Admin WHERE AssetID = '" & sValue1.Replace("'", "''") & "'"

                    Case Utils.LicenseMapperType.File_match
                        ' Value1 is the file name, Value2 the size and Value3 the magic value, and
                        ' all three must match. Val turns text into a number and gives 0 for empty
                        ' text, so a blank size matches only files recorded with size 0. DISTINCT
                        ' stops one asset holding several copies of the file from showing up more
                        ' than once.
                        sSQL = "SELECT DISTINCT Asset.AssetID, Asset.AID " & _
                        "FROM Asset INNER JOIN Win32FilesFound ON Asset.AID = Win32FilesFound.AID " & _
                        "WHERE (((Win32FilesFound.Win32FilesFoundFileName)='" & sValue1.Replace("'", "''") & "') AND ((Win32FilesFound.Win32FilesFoundSize)=" & Val(sValue2) & ") AND ((Win32FilesFound.Win32FilesFoundMagic)=" & Val(sValue3) & "))"

                    Case Utils.LicenseMapperType.Operating_system
                        sSQL = "SELECT Asset.AssetID, Asset.AID FROM Asset INNER JOIN Win32_OperatingSystem ON Asset.AID = Win32_OperatingSystem.AID WHERE Win32_OperatingSystem.Caption = '" & sValue1.Replace("'", "''") & "'"

                    Case Utils.LicenseMapperType.Registry_match
                        sSQL = "SELECT Asset.AssetID, Asset.AID FROM Asset INNER JOIN Win32_RegisteredPackage ON Asset.AID = Win32_RegisteredPackage.AID WHERE Win32_RegisteredPackage.RegisteredName = '" & sValue1.Replace("'", "''") & "' "
                        ' A blank Creator in the rule matches both an empty string and NULL in the
                        ' registry data, because a plain equality test against '' would skip NULL
                        ' rows.
                        If sValue2.Length = 0 Then
                            sSQL &= "AND (Creator = '' OR Creator is null) "
                        Else
                            sSQL &= "AND Creator = '" & sValue2.Replace("'", "''") & "' "
                        End If
                        ' Version follows the same rule as Creator: a blank rule value matches
                        ' both empty and NULL versions.
                        If sValue3.Length = 0 Then
                            sSQL &= "AND (Version = '' OR Version is null) "
                        Else
                            sSQL &= "AND Version = '" & sValue3.Replace("'", "''") & "' "
                        End If

                    Case Utils.LicenseMapperType.Serial_number
                        ' Here Value1 is the serial number and Value2 the operating system
                        ' caption, the reverse of the order the other rules use. Both must match.
                        sSQL = "SELECT Asset.AssetID, Asset.AID FROM Asset INNER JOIN Win32_OperatingSystem ON Asset.AID = Win32_OperatingSystem.AID WHERE Win32_OperatingSystem.Caption = '" & sValue2.Replace("'", "''") & "' AND SerialNumber = '" & sValue1.Replace("'", "''") & "'"

                    ' For an unknown mapper type, sSQL stays the empty string set above, and it is
                    ' still passed to FillDataTable below.
                    Case Else
                        Trace.WriteLine("frmMain.GenSoftwareLicenseTotal Unknown LicenseMapperType")
                End Select

                Trace.WriteLine("frmMain.GenSoftwareLicenseTotal Sql " & sSQL)

                Dim dt1 As New DataTable
                ' The rows of each rule's result are merged into the running list, so an asset
                ' found by two rules counts once.
                m_db.FillDataTable(sSQL, dt1)
                Dim dr1 As DataRow
                For Each dr1 In dt1.Rows
                    ' A row whose AID comes back as -1 from GetRowInteger is skipped and is not
                    ' counted.
                    Dim iAID As Integer = GetRowInteger(dr1, "AID", -1, True)
                    If iAID <> -1 Then
                        ' ArrayList.Contains does a linear search, so this deduplicates. For
                        ' example, if rule 1 finds AIDs 3 and 5 and rule 2 finds 5 and 7, the list
                        ' ends as 3, 5, 7 and the count is 3.
                        If Not GenSoftwareLicenseTotal.Contains(iAID) Then
                            GenSoftwareLicenseTotal.Add(iAID)
                        End If
                    End If
                Next dr1
            Next dr

            Trace.WriteLine("frmMain.GenSoftwareLicenseTotal Total " & GenSoftwareLicenseTotal.Count)

        Catch ex As Exception
			' On any exception the error is logged and the function returns whatever AIDs it had
			' gathered so far, because the return list was created at the start of the Try.
			LogError(PROCNAME, ex, False)
		End Try
		Exit Function

	End Function

	'CR12146 Track the number of software licenses
	Private Function GenSoftwareLicenseDetailReport(ByVal sArg As String) As Boolean
		' Builds the single-licence report. It counts installations through
		' GenSoftwareLicenseTotal, sums the licences bought across all LicenseMapper rows that
		' share this row's vendor and name (and versions), and passes RunQuery a header block with
		' one query that returns the difference. It returns True only when RunQuery reports no
		' error.
		Const PROCNAME As String = "frmMain.GenSoftwareLicenseDetailReport"

		Trace.WriteLine("frmMain.GenSoftwareLicenseDetailReport")

		Try

			GenSoftwareLicenseDetailReport = False

			' sArg must be an integer LicID. CInt throws on other text, the Catch below logs it,
			' and the function returns False.
			Dim iLicID As Integer = CInt(sArg)


			'Generate list of AIDs for this license based on license mapper
			Dim alFound As ArrayList = GenSoftwareLicenseTotal(iLicID)

			Dim iFoundNum As Integer = alFound.Count
			Dim dr As DataRow
			Dim dt As New DataTable


			Me.m_db.FillDataTable("SELECT Vendor, Name, Versions FROM LicenseMapper WHERE LicID = " & iLicID, dt)
			' If no LicenseMapper row has this LicID, the function exits with False before any
			' report is built.
			If dt.Rows.Count = 0 Then Exit Function

            dr = dt.Rows(0)
			Dim sVendor As String = GetRowString(dr, "Vendor")
			Dim sName As String = GetRowString(dr, "Name")
			Dim sVersions As String = GetRowString(dr, "Versions")

			'Calculate the total number of licenses bought for this license-name & versions
			Dim iToLicense As Integer = 0
			' Purchases are pooled across every LicenseMapper row with the same vendor and name.
			' The found count, however, comes only from this LicID's rules.
			Dim sSQL As String = "SELECT LicID, Vendor, Name, NumLicenses FROM LicenseMapper WHERE Vendor='" & sVendor.Replace("'", "''") & "' AND Name='" & sName.Replace("'", "''") & "'"
			' With no versions on this row, no Versions filter is added, so rows of every version
			' for the vendor and name are summed.
			If sVersions.Length > 0 Then
				sSQL &= " AND Versions='" & sVersions.Replace("'", "''") & "'"
			End If
			dt = New DataTable
			Me.m_db.FillDataTable(sSQL, dt)
			' A NumLicenses value that GetRowInteger cannot read counts as 0 here.
			For Each dr In dt.Rows
				iToLicense += GetRowInteger(dr, "NumLicenses", 0, True)
			Next dr

			' The report text for RunQuery is a sequence of ##KEY# lines, each followed by its
			' value on the next line, ending with ##SQL# and the query. The counts are pasted into
			' the query as literals. For example, licences bought 10 + 5 and 12 found gives "15 -
			' 12 AS [plus or minus]", which the database evaluates to 3. Buying fewer than were
			' found gives a negative number. ORDER BY 2,1,5 sorts by column position: Vendor,
			' Name, then serial number.
			sSQL = "##TITLE#" & vbCrLf & _
				"Software license summary report" & vbCrLf & _
				"##NEGATIVERED#" & vbCrLf & _
				"true" & vbCrLf & _
				"##VERTICAL#" & vbCrLf & _
				"true" & vbCrLf & _
				"##ONETABLE#" & vbCrLf & _
				"true" & vbCrLf & _
				"##SQL#" & vbCrLf & _
				"SELECT Name, Vendor, Versions, LicenseType AS [License type], LicenseSerialNum AS [License serial No], Licensee, FromDate AS [From date], ToDate AS [To date], Info1 AS [Info 1], Info2 AS [Info 2], Info3 AS [Info 3], Comments, NumLicenses AS [Num licenses], " & _
				iFoundNum & " as [Installations found], " & _
				iToLicense & " - " & iFoundNum & " AS [plus or minus] FROM LicenseMapper WHERE LicID = " & iLicID & " ORDER BY 2,1,5"

			' RunQuery returns an empty string on success, or otherwise the error text, which is
			' traced.
			Dim sError As String = RunQuery(sSQL, False, True)

			If sError.Length = 0 Then
				GenSoftwareLicenseDetailReport = True
			Else
				Trace.WriteLine("frmMain.GenSoftwareLicenseDetailReport Query failed '" & sError & "'")
			End If

		Catch ex As Exception
			LogError(PROCNAME, ex, False)
		End Try
		Exit Function

	End Function

	'CR12146 Track the number of software licenses
    Private Function GenSoftwareLicenseReport(ByVal Vendor As String, _
                                              ByVal Name As String) As Boolean
		' Builds the summary report for all licences, or only those of one vendor, or of one
		' vendor and name. It emits one ##SQL# section per LicenseMapper row, each carrying that
		' row's found count and its pooled purchase total. It returns False when no licence row
		' matches or the query fails.
		Const PROCNAME As String = "frmMain.GenSoftwareLicenseReport"

		Trace.WriteLine("frmMain.GenSoftwareLicenseReport")

        'Get a list of all the licenses software

		Try

			GenSoftwareLicenseReport = False

			Dim sReportTitle As String = "Software license summary report"

            Dim sSQL As String = _
                "SELECT LicID, Vendor, Name, Versions, NumLicenses " & _
                "FROM LicenseMapper "

            ' The Name filter is applied only when a Vendor is given; a Name passed with an empty
            ' Vendor is ignored. With both given, the title becomes "Vendor (Name)" and no longer
            ' holds the summary wording.
            If Vendor IsNot Nothing AndAlso Vendor.Length > 0 Then
                sSQL &= "WHERE Vendor = '" & Vendor.Replace("'", "''") & "' "
                sReportTitle &= " for " & Vendor

                If Name IsNot Nothing AndAlso Name.Length > 0 Then
                    sSQL &= "AND Name = '" & Name.Replace("'", "''") & "'"
                    sReportTitle = Vendor & " (" & Name & ")"
                End If
            End If

            'This should avoid grouping all the nulls in to one masive group
            'that on a SqlServer system will sort as UNKNOWN last
            sSQL &= " ORDER BY Vendor, Name"

            Dim dt As New DataTable
            m_db.FillDataTable(sSQL, dt)

            ' No matching licence rows means no report, and the function returns False.
            If dt.Rows.Count = 0 Then Exit Function

            ' This header is written once. The per-licence blocks appended in the loop add their
            ' own ##HEADING#, ##NEGATIVERED# and ##SQL# lines after it.
            sSQL = "##TITLE#" & vbCrLf & _
                sReportTitle & vbCrLf & _
                "##VERTICAL#" & vbCrLf & _
                "false" & vbCrLf & _
                "##ONETABLE#" & vbCrLf & _
                "true" & vbCrLf

            ' True for the first licence block only. It is written into each block as the text
            ' True or False, by converting a Boolean to a string.
            Dim fHeading As Boolean = True
            For Each dr As DataRow In dt.Rows

				Dim iLicID As Integer = GetRowInteger(dr, "LicID", 0, True)
                ' Vendor and name have their quotes doubled here, before use in the
                ' DataTable.Select filters below. The Versions value is escaped inline where it is
                ' used.
                Dim sVendor1 As String = GetRowString(dr, "Vendor").Replace("'", "''")
                Dim sName1 As String = GetRowString(dr, "Name").Replace("'", "''")
                Dim sVersions As String = GetRowString(dr, "Versions")

                'Calculate the total number of licenses bought for this license-name & version
                Dim iToLicense As Integer = 0

                Dim drlist() As DataRow
                ' The purchase total is summed from the rows already loaded, not from a new query.
                ' For example, two rows for the same vendor, name and versions, with 10 and 5
                ' licences, each report 15 bought. A row with no versions sums every version of
                ' that vendor and name in the loaded table.
                If sVersions.Length = 0 Then
                    drlist = dt.Select("Vendor='" & sVendor1 & "' AND Name='" & sName1 & "'")
                Else
                    drlist = dt.Select("Vendor='" & sVendor1 & "' AND Name='" & sName1 & "' AND Versions='" & sVersions.Replace("'", "''") & "'")
                End If
                For Each dr1 As DataRow In drlist
                    iToLicense += GetRowInteger(dr1, "NumLicenses", 0, True)
                Next dr1

                ' One GenSoftwareLicenseTotal call per licence row, so the number of database
                ' queries grows with the number of licences times the number of their rules.
                Dim alFound As ArrayList = GenSoftwareLicenseTotal(iLicID)
                Dim iFoundNum As Integer = alFound.Count

                ' Each block ends with the query for a single LicID. The found and bought numbers
                ' are literals, so the database only computes the difference.
                sSQL &= "##HEADING#" & vbCrLf & _
                    fHeading & vbCrLf & _
                    "##NEGATIVERED#" & vbCrLf & _
                    "true" & vbCrLf & _
                    "##SQL#" & vbCrLf & _
                    "SELECT Vendor, Name, Versions, LicenseSerialNum AS [License serial num], NumLicenses AS [Num licenses], " & _
                    iFoundNum & " as [Installations found], " & _
                    iToLicense & " - " & iFoundNum & " AS [plus or minus] FROM LicenseMapper WHERE LicID = " & iLicID & _
                    " ORDER BY 1,2,3"

                sSQL &= vbCrLf
                ' Every block after the first is written with the heading flag set to False.
                fHeading = False

            Next dr

            Dim sError As String = RunQuery(sSQL, False, True)

            If sError.Length = 0 Then
                GenSoftwareLicenseReport = True
            Else
                Trace.WriteLine("frmMain.GenSoftwareLicenseReport Query failed '" & sError & "'")
            End If

        Catch ex As Exception
            LogError(PROCNAME, ex, False)
        End Try
        Exit Function

    End Function

#End Region

    ''' <summary>
    ''' Lists the Linux assets, with machine type, host name and OS release, under a title taken
    ''' from the tree node's text. When the node is a NodeComputerType, the list is limited to the
    ''' assets that its group's WHERE clause selects. It returns True when RunQuery reports no
    ''' error.
    ''' </summary>
    Private Function LinuxComputerRecords(ByVal Node As UltraTreeNode) As Boolean
        Const PROCNAME As String = "frmMain.LinuxComputerRecords"

        Trace.WriteLine("frmMain.LinuxComputerRecords")

        Try

            LinuxComputerRecords = False
            Dim sSQL As String
            ' The LEFT JOINs keep Linux assets that have no machine, network or OS rows; those
            ' columns come back NULL. An asset with several rows in one joined table appears once
            ' per row.
            sSQL = "##TITLE#" & vbCrLf & _
                Node.Text & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                "False" & vbCrLf & _
                "##SQL#" & vbCrLf & _
                "SELECT Asset.[AssetID], LinuxMachine.[Type], LinuxNetwork.[Hostname], LinuxOS.[Release]" & _
                "FROM (((Asset LEFT JOIN LinuxMachine ON LinuxMachine.AID = Asset.AID) LEFT JOIN LinuxNetwork ON LinuxNetwork.AID = Asset.AID) LEFT JOIN LinuxOS ON LinuxOS.AID = Asset.AID) WHERE Asset.[AssetType] = 'Linux'"

            ' For any other kind of node, the query covers every asset whose AssetType is Linux.
            If TypeOf Node Is NodeComputerType Then
                Dim cNode As NodeComputerType = CType(Node, NodeComputerType)
                sSQL &= String.Format(" AND {0}", GroupAssetsWhereClause(cNode.GroupID))
            End If

            Dim sError As String = RunQuery(sSQL, False, True)

            If sError.Length = 0 Then
                LinuxComputerRecords = True
            Else
                Trace.WriteLine("frmMain.LinuxComputerRecords Query failed '" & sError & "'")
            End If

        Catch ex As Exception
            LogError(PROCNAME, ex, False)
        End Try
        Exit Function

    End Function

    ''' <summary>
    ''' Builds the Mac asset detail report as a caption and four titled sections: General, CPU,
    ''' Volumes and TCPIP. Each section has its own query on one AID, and RunQuery runs them
    ''' together. The Node argument is not used.
    ''' </summary>
    Private Function MacAssetSummary(ByVal AID As String, _
                                     ByVal Node As UltraTreeNode) As Boolean
        Const PROCNAME As String = "frmMain.MacAssetSummary"
        Trace.WriteLine("frmMain.MacAssetSummary")

        Try

            MacAssetSummary = False
            ' Round-tripping the AID through CInt means only an integer reaches the SQL below.
            ' Non-numeric text throws, is logged by the Catch, and gives False.
            AID = CStr(CInt(AID))

            'Get asset name from m_dtTreeAsset (from ProcessTreeNodeInfo)
            Dim sAssetID As String
            ' The caption is looked up in m_dtTreeAsset, which must already be filled. The caption
            ' stays "Unknown" unless exactly one row has this AID and its AssetID is not null.
            Dim drow() As DataRow = m_dtTreeAsset.Select("AID=" & AID)
            sAssetID = "Unknown"
            If drow.Length = 1 Then
                If Not drow(0).IsNull("AssetID") Then sAssetID = CStr(drow(0).Item(0))
            End If

            'Set caption
            Dim sSQL As String
            sSQL = "##CAPTION#" & vbCrLf & _
                sAssetID & vbCrLf & _
                "##TITLE#" & vbCrLf & _
                "General" & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                "true" & vbCrLf & _
                "##SQL#" & vbCrLf
            ' Sizes are converted from bytes by dividing by 1024 three times. On SQL Server the
            ' column is first cast to float, so integer division cannot truncate before ROUND. For
            ' example, 500,000,000,000 bytes gives 465.66 GB, where plain integer division would
            ' give 465.
            If m_db.IsJet Then
                sSQL &= "SELECT MacHardware.[MacComputerName], MacHardware.[ModelName], MacOS.[SystemVersion], MacOS.[QuickTimeVersion], MacOS.[CarbonVersion], ROUND(DrivesSummary.[FixedTotalSpace]/1024/1024/1024, 2) AS FixedTotalSpace_GB, ROUND(DrivesSummary.[FixedAvailableSpace]/1024/1024/1024, 2) AS FixedAvailableSpace_GB, MacAppleTalkNetwork.[NetworkID], MacAppleTalkNetwork.[NodeID], ROUND(MacMemory.[PhysicalMemory]/1024,0) AS PhysicalMemory_MB FROM   (  (  (  (  ( Asset LEFT JOIN DrivesSummary ON DrivesSummary.AID = Asset.AID) LEFT JOIN MacAppleTalkNetwork ON MacAppleTalkNetwork.AID = Asset.AID) LEFT JOIN MacHardware ON MacHardware.AID = Asset.AID) LEFT JOIN MacMemory ON MacMemory.AID = Asset.AID) LEFT JOIN MacOS ON MacOS.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf
            Else
                sSQL &= "SELECT MacHardware.[MacComputerName], MacHardware.[ModelName], MacOS.[SystemVersion], MacOS.[QuickTimeVersion], MacOS.[CarbonVersion], ROUND(CAST(DrivesSummary.[FixedTotalSpace] AS float)/1024/1024/1024,2) AS FixedTotalSpace_GB, ROUND(CAST(DrivesSummary.[FixedAvailableSpace] AS float)/1024/1024/1024,2) AS FixedAvailableSpace_GB, MacAppleTalkNetwork.[NetworkID], MacAppleTalkNetwork.[NodeID], ROUND(CAST(MacMemory.[PhysicalMemory] AS float)/1024,0) AS PhysicalMemory_MB FROM   (  (  (  (  ( Asset LEFT JOIN DrivesSummary ON DrivesSummary.AID = Asset.AID) LEFT JOIN MacAppleTalkNetwork ON MacAppleTalkNetwork.AID = Asset.AID) LEFT JOIN MacHardware ON MacHardware.AID = Asset.AID) LEFT JOIN MacMemory ON MacMemory.AID = Asset.AID) LEFT JOIN MacOS ON MacOS.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf
            End If
            ' The CPU section lists one row per CPUInfo row for the asset. The LEFT JOIN still
            ' returns one row of NULLs when the asset has none.
            sSQL &= "##TITLE#" & vbCrLf & _
                "CPU" & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                "false" & vbCrLf & _
                "##SQL#" & vbCrLf & _
                "SELECT CPUInfo.[Class] AS [CPU Class], CPUInfo.[Speed] FROM  (Asset LEFT JOIN CPUInfo ON CPUInfo.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf & _
                "##TITLE#" & vbCrLf & _
                    "Volumes" & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                    "false" & vbCrLf & _
                "##SQL#" & vbCrLf
            ' Volume size and free space get the same byte-to-GB conversion, with the same float
            ' cast on SQL Server.
            If m_db.IsJet Then
                sSQL &= "SELECT MacVolumes.[Name]," & _
                    " MacVolumes.[Format]," & _
                    " ROUND(MacVolumes.[SizeBytes]/1024/1024/1024, 2) AS SizeBytes_GB," & _
                    " ROUND(MacVolumes.[Free]/1024/1024/1024, 2) AS Free_GB," & _
                    " MacVolumes.[Shared]" & _
                " FROM  (Asset LEFT JOIN MacVolumes ON MacVolumes.AID = Asset.AID)" & _
                " WHERE Asset.AID = " & AID & vbCrLf
            Else
                sSQL &= "SELECT MacVolumes.[Name]," & _
                    " MacVolumes.[Format]," & _
                    " ROUND(CAST(MacVolumes.[SizeBytes] AS float)/1024/1024/1024,2) AS SizeBytes_GB," & _
                    " ROUND(CAST(MacVolumes.[Free] AS float)/1024/1024/1024,2) AS Free_GB," & _
                    " MacVolumes.[Shared]" & _
                " FROM  (Asset LEFT JOIN MacVolumes ON MacVolumes.AID = Asset.AID)" & _
                " WHERE Asset.AID = " & AID & vbCrLf
            End If
            ' Every section's SQL ends with vbCrLf, so the next ##TITLE# key starts on its own
            ' line.
            sSQL &= "##TITLE#" & vbCrLf & _
                    "TCPIP" & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                    "false" & vbCrLf & _
                "##SQL#" & vbCrLf & _
                "SELECT MacTCPIP.[Active], MacTCPIP.[Version], MacTCPIP.[DefaultGateway], MacTCPIP.[DomainName], MacTCPIP.[NameServer] FROM  (Asset LEFT JOIN MacTCPIP ON MacTCPIP.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf

            ' All sections go to RunQuery as one text. Any error text it returns makes the
            ' function return False.
            Dim sError As String = RunQuery(sSQL, False, True)
            If sError.Length = 0 Then
                MacAssetSummary = True
            Else
                Trace.WriteLine("frmMain.MacAssetSummary Query failed '" & sError & "'")
            End If

        Catch ex As Exception
            LogError(PROCNAME, ex, False)
        End Try
        Exit Function
    End Function

    ''' <summary>
    ''' Builds the Linux asset detail report as a caption and five titled sections: General, Memory,
    ''' Drive, TCPIP and Devices. Each section has its own query on one AID. The Node argument is
    ''' not used.
    ''' </summary>
    Private Function LinuxAssetSummary(ByVal AID As String, _
                                       ByVal Node As UltraTreeNode) As Boolean
        Const PROCNAME As String = "frmMain.LinuxAssetSummary"
        Trace.WriteLine("frmMain.LinuxAssetSummary")

        Try

            LinuxAssetSummary = False
            ' As in the Mac summary, the AID is forced to an integer before it goes into SQL, and
            ' non-numeric input ends in the Catch.
            AID = CStr(CInt(AID))

            'Get asset name from m_dtTreeAsset (from ProcessTreeNodeInfo)
            Dim sAssetID As String
            Dim drow() As DataRow = m_dtTreeAsset.Select("AID=" & AID)
            sAssetID = "Unknown"
            If drow.Length = 1 Then
                If Not drow(0).IsNull("AssetID") Then sAssetID = CStr(drow(0).Item(0))
            End If

            'Set caption
            Dim sSQL As String
            sSQL = "##CAPTION#" & vbCrLf & _
                sAssetID & vbCrLf & _
                "##TITLE#" & vbCrLf & _
                "General" & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                "true" & vbCrLf & _
                "##SQL#" & vbCrLf
            ' Disk space is converted from bytes to GB, rounded to 2 places. SQL Server gets a
            ' float cast so the division is not done on integers.
            If m_db.IsJet Then
                sSQL &= "SELECT LinuxMachine.[Type] AS [Machine Type], LinuxOS.[Type] AS [OS Type], LinuxOS.[Release] AS [OS Release], ROUND(DrivesSummary.[FixedTotalSpace]/1024/1024/1024, 2) AS [Total Fixed Disc Space GB], ROUND(DrivesSummary.[FixedAvailableSpace]/1024/1024/1024, 2) AS [Available Disc Space GB] FROM   (  ( (Asset LEFT JOIN LinuxMachine ON LinuxMachine.AID = Asset.AID) LEFT JOIN LinuxOS ON LinuxOS.AID = Asset.AID) LEFT JOIN DrivesSummary ON DrivesSummary.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf
            Else
                sSQL &= "SELECT LinuxMachine.[Type] AS [Machine Type], LinuxOS.[Type] AS [OS Type], LinuxOS.[Release] AS [OS Release], ROUND(CAST(DrivesSummary.[FixedTotalSpace] AS float)/1024/1024/1024,2) AS [Total Fixed Disc Space GB], ROUND(CAST(DrivesSummary.[FixedAvailableSpace] AS float)/1024/1024/1024,2) AS [Available Disc Space GB] FROM   (  ( (Asset LEFT JOIN LinuxMachine ON LinuxMachine.AID = Asset.AID) LEFT JOIN LinuxOS ON LinuxOS.AID = Asset.AID) LEFT JOIN DrivesSummary ON DrivesSummary.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf
            End If
            ' Memory figures are shown as stored, with no unit conversion, unlike the disk
            ' figures.
            sSQL &= "##TITLE#" & vbCrLf & _
                "Memory" & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                "false" & vbCrLf & _
                "##SQL#" & vbCrLf & _
                "SELECT LinuxMemory.[PhysicalMemory], LinuxMemory.[FreeMemory], LinuxMemory.[SwapMemory], LinuxMemory.[SwapMemoryFree] FROM  (Asset LEFT JOIN LinuxMemory ON LinuxMemory.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf & _
                    "##TITLE#" & vbCrLf & _
                    "Drive" & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                    "false" & vbCrLf & _
                "##SQL#" & vbCrLf
            ' Drive capacity uses the same bytes-to-GB conversion as the General section.
            If m_db.IsJet Then
                sSQL &= "SELECT LinuxDrives.[Type], LinuxDrives.[Controller], LinuxDrives.[Model], ROUND(LinuxDrives.[Capacity]/1024/1024/1024, 2) AS [Capacity GB] FROM  (Asset LEFT JOIN LinuxDrives ON LinuxDrives.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf
            Else
                sSQL &= "SELECT LinuxDrives.[Type], LinuxDrives.[Controller], LinuxDrives.[Model], ROUND(CAST(LinuxDrives.[Capacity] AS float)/1024/1024/1024,2) AS [Capacity GB] " & _
                        " FROM  (Asset LEFT JOIN LinuxDrives ON LinuxDrives.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf
            End If
            ' The TCPIP and Devices sections each list one row per adapter or device row of the
            ' asset.
            sSQL &= "##TITLE#" & vbCrLf & _
                    "TCPIP" & vbCrLf & _
                    "##VERTICAL##" & vbCrLf & _
                    "false" & vbCrLf & _
                    "##SQL#" & vbCrLf & _
                    "SELECT LinuxTCPIP.[AdapterName], LinuxTCPIP.[IPAddress], LinuxTCPIP.[NetMask], LinuxTCPIP.[DefaultGateway], LinuxTCPIP.[DHCPEnabled] FROM  (Asset LEFT JOIN LinuxTCPIP ON LinuxTCPIP.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf & _
                        "##TITLE#" & vbCrLf & _
                        "Devices" & vbCrLf & _
                    "##VERTICAL##" & vbCrLf & _
                        "false" & vbCrLf & _
                    "##SQL#" & vbCrLf & _
                    "SELECT LinuxDevices.[Type], LinuxDevices.[BusType], LinuxDevices.[Model] FROM  (Asset LEFT JOIN LinuxDevices ON LinuxDevices.AID = Asset.AID) WHERE Asset.AID = " & AID & vbCrLf

            Dim sError As String = RunQuery(sSQL, False, True)
            If sError.Length = 0 Then
                LinuxAssetSummary = True
            Else
                Trace.WriteLine("frmMain.LinuxAssetSummary Query failed '" & sError & "'")
            End If

        Catch ex As Exception
            LogError(PROCNAME, ex, False)
        End Try
        Exit Function
    End Function

    ''' <summary>
    ''' Lists the Mac assets, with computer name, model and system version, under a title taken from
    ''' the tree node's text. A NodeComputerType node adds its group's WHERE clause to limit the
    ''' list. It returns True when RunQuery reports no error.
    ''' </summary>
    Private Function MacComputerRecords(ByVal Node As UltraTreeNode) As Boolean
        Const PROCNAME As String = "frmMain.MacComputerRecords"

        Trace.WriteLine("frmMain.MacComputerRecords")

        Try

            MacComputerRecords = False

            Dim sSQL As String
            ' The LEFT JOINs keep Mac assets that have no hardware or OS rows, with those columns
            ' NULL.
            sSQL = "##TITLE#" & vbCrLf & _
                Node.Text & vbCrLf & _
                "##VERTICAL##" & vbCrLf & _
                "False" & vbCrLf & _
                "##SQL#" & vbCrLf & _
                "SELECT Asset.[AssetID], MacHardware.[MacComputerName], MacHardware.[ModelName], MacOS.[SystemVersion] FROM   ( (Asset LEFT JOIN MacHardware ON MacHardware.AID = Asset.AID) LEFT JOIN MacOS ON MacOS.AID = Asset.AID) WHERE Asset.[AssetType] = 'Mac'"

            ' Without a NodeComputerType node, every asset whose AssetType is Mac is listed.
            If TypeOf Node Is NodeComputerType Then
                Dim cNode As NodeComputerType = CType(Node, NodeComputerType)
                sSQL &= String.Format(" AND {0}", GroupAssetsWhereClause(cNode.GroupID))
            End If

            Dim sError As String = RunQuery(sSQL, False, True)

            If sError.Length = 0 Then
                MacComputerRecords = True
            Else
                Trace.WriteLine("frmMain.MacComputerRecords Query failed '" & sError & "'")
            End If

        Catch ex As Exception
            LogError(PROCNAME, ex, False)
        End Try
        Exit Function

    End Function


End Class
