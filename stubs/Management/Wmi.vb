' Stand-in for the Windows WMI service behind System.Management: the namespaces and classes the
' Audit Console queries (root\cimv2 Win32_* classes, root\SecurityCenter products, root\default
' StdRegProv), a small WQL parser (SELECT <fields>|* FROM <class> [WHERE p = 'x' [AND ...]]) and
' the instances, read from this machine's own state: /proc, /sys, /etc, DriveInfo,
' NetworkInterface and dpkg's package list. A class the machine has nothing for answers with no
' instances; an unknown class or property raises ManagementException as WMI does.
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Row = System.Collections.Generic.Dictionary(Of String, Object)

Namespace System.Management

    Friend Module Wmi

        Private Class ClassDef
            Public Name As String
            Public Props As New List(Of PropertyData)
            Public Instances As Func(Of List(Of Row))
        End Class

        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        ''' <summary>
        ''' Only these four namespaces exist here, so any other (root\SecurityCenter2 or root\WMI,
        ''' for instance) fails Connect with InvalidNamespace, and __NAMESPACE lists only these
        ''' children, where Windows holds many more.
        ''' </summary>
        Private ReadOnly NamespaceNames As String() = {"root", "root\CIMV2", "root\DEFAULT", "root\SecurityCenter"}
        Private ReadOnly Schema As Dictionary(Of String, Dictionary(Of String, ClassDef)) = BuildSchema()

#Region "Schema: class -> properties (name, or name:type; [] marks an array; default type string)"
        Private Function BuildSchema() As Dictionary(Of String, Dictionary(Of String, ClassDef))
            Dim s As New Dictionary(Of String, Dictionary(Of String, ClassDef))(StringComparer.OrdinalIgnoreCase)
            For Each ns In NamespaceNames
                s(ns) = New Dictionary(Of String, ClassDef)(StringComparer.OrdinalIgnoreCase)
                Dim children As String = ns
                Def(s, ns, "__NAMESPACE", "Name", Function() NamespaceNames.Where(Function(n) n.StartsWith(children & "\", StringComparison.OrdinalIgnoreCase) AndAlso n.IndexOf("\"c, children.Length + 1) < 0).Select(Function(n) NewRow("Name", n.Substring(children.Length + 1))).ToList())
            Next
            Const C As String = "root\CIMV2"
            ' Each class keeps only the properties listed in its line, a subset of the Windows
            ' class. A query naming any other real property, such as Win32_OperatingSystem's
            ' OSType, raises InvalidQuery here, and a property that is listed but never filled by
            ' a reader comes back null.
            Def(s, C, "Win32_ComputerSystem", "Caption Description Manufacturer Model Domain DomainRole:u16 Name DNSHostName PartOfDomain:b Workgroup TotalPhysicalMemory:u64 UserName NumberOfProcessors:u32 NumberOfLogicalProcessors:u32 PrimaryOwnerName Status", AddressOf ComputerSystem)
            Def(s, C, "Win32_ComputerSystemProduct", "Caption Description IdentifyingNumber Name Vendor Version UUID", AddressOf ComputerSystemProduct)
            Def(s, C, "Win32_Processor", "Manufacturer MaxClockSpeed:u32 Family:u16 SocketDesignation Name CurrentClockSpeed:u32 UniqueId Description Caption Version L2CacheSize:u32 L3CacheSize:u32 ExtClock:u32 CurrentVoltage:u16 DeviceID NumberOfCores:u32 NumberOfLogicalProcessors:u32 ProcessorId Architecture:u16 AddressWidth:u16 DataWidth:u16 Status", AddressOf Processors)
            Def(s, C, "Win32_TapeDrive", "Availability:u16 Caption Compression:u32 CompressionMethod DefaultBlockSize:u64 Description DeviceID Id InstallDate:dt LastErrorCode:u32 Manufacturer MaxBlockSize:u64 MaxMediaSize:u64 MaxPartitionCount:u32 MediaType MinBlockSize:u64 Name NeedsCleaning:b NumberOfMediaSupported:u32 Status StatusInfo:u16 SystemCreationClassName SystemName")
            Def(s, C, "Win32_CDROMDrive", "Availability:u16 Caption Description DeviceID Drive Id InstallDate:dt LastErrorCode:u32 Manufacturer MaxBlockSize:u64 MaxMediaSize:u64 MediaLoaded:b MediaType MinBlockSize:u64 Name NeedsCleaning:b NumberOfMediaSupported:u32 SCSIBus:u32 SCSILogicalUnit:u16 SCSIPort:u16 SCSITargetId:u16 Size:u64 Status StatusInfo:u16 SystemName TransferRate:r64 VolumeName VolumeSerialNumber", AddressOf CDROMDrives)
            Def(s, C, "Win32_SerialPortConfiguration", "BaudRate:u32 BitsPerByte:u32 Parity Description Name StopBits")
            Def(s, C, "Win32_LogicalDisk", "DeviceID Caption Name FileSystem FreeSpace:u64 Size:u64 Description VolumeName VolumeSerialNumber Compressed:b DriveType:u32 ProviderName", AddressOf LogicalDisks)
            Def(s, C, "Win32_PhysicalMemory", "BankLabel Capacity:u64 DataWidth:u16 Description Caption PositionInRow:u32 Speed:u32 FormFactor:u16 DeviceLocator Manufacturer PartNumber SerialNumber Tag", AddressOf PhysicalMemory)
            Def(s, C, "Win32_POTSModem", "Caption Model AttachedTo CountrySelected Default:b MaxBaudRateToPhone:u32 MaxBaudRateToSerialPort:u32 DriverDate:dt DeviceID Name")
            Def(s, C, "Win32_PointingDevice", "HardwareType Manufacturer Name Caption Description DeviceID Status Handedness:u16 NumberOfButtons:u8", AddressOf PointingDevices)
            Def(s, C, "Win32_SystemSlot", "Caption SlotDesignation ConnectorType:u16[] CurrentUsage:u16 Tag")
            Def(s, C, "Win32_UserAccount", "Caption Description Disabled:b Domain FullName LocalAccount:b Name PasswordChangeable:b PasswordExpires:b PasswordRequired:b SID Status", AddressOf UserAccounts)
            Def(s, C, "Win32_NetworkAdapter", "MACAddress DeviceID ProductName AdapterType Caption ConfigManagerErrorCode:u32 Description Index:u32 InterfaceIndex:u32 InstallDate:dt Manufacturer Name NetConnectionID NetConnectionStatus:u16 NetEnabled:b PhysicalAdapter:b Speed:u64 Status", AddressOf NetworkAdapters)
            Def(s, C, "Win32_NetworkAdapterConfiguration", "Caption Description Index:u32 InterfaceIndex:u32 IPEnabled:b MACAddress IPAddress[] IPSubnet[] DefaultIPGateway[] DHCPEnabled:b DHCPServer DHCPLeaseObtained:dt DHCPLeaseExpires:dt DNSHostName DNSDomain DNSServerSearchOrder[] WINSEnableLMHostsLookup:b WINSPrimaryServer WINSSecondaryServer ServiceName SettingID", AddressOf NetworkConfigurations)
            Def(s, C, "Win32_OperatingSystem", "BuildNumber CSDVersion SerialNumber BuildType Caption Name CSName WindowsDirectory SystemDirectory FreePhysicalMemory:u64 FreeVirtualMemory:u64 FreeSpaceInPagingFiles:u64 TotalVisibleMemorySize:u64 TotalVirtualMemorySize:u64 Description InstallDate:dt LastBootUpTime:dt LocalDateTime:dt RegisteredUser CountryCode OSLanguage:u32 OSArchitecture NumberOfProcesses:u32 Version ProductType:u32 Status", AddressOf OperatingSystem)
            Def(s, C, "Win32_DiskDrive", "DeviceID Caption Index:u32 MediaType Model Size:u64 Status SectorsPerTrack:u32 TotalCylinders:u64 TotalHeads:u32 TotalSectors:u64 TotalTracks:u64 TracksPerCylinder:u32 BytesPerSector:u32 Partitions:u32 SerialNumber", AddressOf DiskDrives)
            Def(s, C, "Win32_Printer", "DriverName Name Caption PortName HorizontalResolution:u32 VerticalResolution:u32 Default:b Local:b Status", AddressOf Printers)
            Def(s, C, "Win32_Service", "DisplayName Name Description PathName Started:b State StartMode Status")
            Def(s, C, "Win32_VideoController", "Description Name Caption CurrentNumberOfColors:u64 CurrentHorizontalResolution:u32 CurrentVerticalResolution:u32 AdapterRAM:u32 CurrentBitsPerPixel:u32 CurrentRefreshRate:u32 DeviceID DriverDate:dt InfFileName InstalledDisplayDrivers PNPDeviceID Status VideoModeDescription VideoProcessor", Function() PciDevices("0x03"))
            Def(s, C, "Win32_SoundDevice", "Availability:u16 Caption ConfigManagerErrorCode:u32 Description DeviceID Manufacturer Name ProductName Status", AddressOf SoundDevices)
            Def(s, C, "Win32_PCMCIAController", "Caption ConfigManagerErrorCode:u32 Description DeviceID Manufacturer Name Status")
            Def(s, C, "Win32_USBController", "Caption Description DeviceID Manufacturer Name PNPDeviceID Status", Function() PciDevices("0x0c03"))
            Def(s, C, "Win32_Keyboard", "Caption Description DeviceID Layout Name NumberOfFunctionKeys:u16 Status SystemName", AddressOf Keyboards)
            Def(s, C, "Win32_BaseBoard", "Caption Manufacturer Name Product SerialNumber Tag Version", AddressOf BaseBoard)
            Def(s, C, "Win32_Product", "Caption Description IdentifyingNumber InstallLocation InstallState:i16 Name Vendor Version InstallDate InstallDate2:dt", AddressOf Products)
            Def(s, C, "Win32_DFSTarget", "Caption Description InstallDate:dt LinkName Name ServerName ShareName State:u32 Status")
            Def(s, C, "Win32_BIOS", "Caption Description Name ReleaseDate:dt Manufacturer Version SMBIOSBIOSVersion SerialNumber Status", AddressOf Bios)
            Def(s, C, "Win32_SystemDriver", "Caption Description DisplayName Name PathName InstallDate:dt ServiceType Started:b StartMode State Status", AddressOf SystemDrivers)
            Def(s, C, "Win32_DesktopMonitor", "Availability:u16 Caption Description DeviceID MonitorManufacturer MonitorType Name PixelsPerXLogicalInch:u32 PixelsPerYLogicalInch:u32 ScreenHeight:u32 ScreenWidth:u32 Status SystemName")
            Def(s, C, "Win32_Environment", "Caption Description Name VariableValue SystemVariable:b UserName Status", AddressOf EnvironmentVariables)
            Def(s, C, "Win32_NetworkConnection", "ResourceType Name RemoteName Caption ConnectionState ConnectionType Description DisplayType InstallDate:dt LocalName Persistent:b ProviderName RemotePath UserName Status")
            Def(s, C, "Win32_LogicalMemoryConfiguration", "AvailableVirtualMemory:u32 Caption Description Name SettingID TotalPageFileSpace:u32 TotalPhysicalMemory:u32 TotalVirtualMemory:u32", AddressOf LogicalMemory)
            Def(s, C, "Win32_PageFileUsage", "AllocatedBaseSize:u32 Caption Description Name PeakUsage:u32 CurrentUsage:u32", AddressOf PageFiles)
            Def(s, C, "Win32_FloppyDrive", "Caption Description DeviceID Manufacturer Name Status")
            Def(s, C, "CIM_VideoControllerResolution", "Caption Description SettingID HorizontalResolution:u32 VerticalResolution:u32 NumberOfColors:u64 RefreshRate:u32")
            ' No security product registers itself with a Security Center on this machine.
            Const SC As String = "root\SecurityCenter"
            Def(s, SC, "AntiSpywareProduct", "companyName displayName instanceGuid productUptoDate:b versionNumber productEnabled:b")
            Def(s, SC, "AntiVirusProduct", "companyName displayName instanceGuid productUptoDate:b versionNumber onAccessScanningEnabled:b")
            Def(s, SC, "FirewallProduct", "companyName displayName instanceGuid productUptoDate:b versionNumber enabled:b")
            Def(s, "root\DEFAULT", "StdRegProv", "")
            Return s
        End Function

        Private Sub Def(s As Dictionary(Of String, Dictionary(Of String, ClassDef)), ns As String, name As String, props As String, Optional instances As Func(Of List(Of Row)) = Nothing)
            Dim cd As New ClassDef With {.Name = name, .Instances = instances}
            For Each token In props.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim isArray As Boolean = token.EndsWith("[]")
                If isArray Then token = token.Substring(0, token.Length - 2)
                Dim parts = token.Split(":"c)
                cd.Props.Add(New PropertyData(parts(0), TypeCode(If(parts.Length > 1, parts(1), "s")), isArray, Nothing))
            Next
            s(ns)(name) = cd
        End Sub

        Private Function TypeCode(code As String) As CimType
            Select Case code
                Case "b" : Return CimType.Boolean
                Case "u8" : Return CimType.UInt8
                Case "u16" : Return CimType.UInt16
                Case "u32" : Return CimType.UInt32
                Case "u64" : Return CimType.UInt64
                Case "i16" : Return CimType.SInt16
                Case "i32" : Return CimType.SInt32
                Case "r64" : Return CimType.Real64
                Case "dt" : Return CimType.DateTime
                Case Else : Return CimType.String
            End Select
        End Function
#End Region

#Region "Hosts, namespaces, values"
        ''' <summary>Only these names are this machine: empty, ".", its host name, localhost, 127.0.0.1.</summary>
        Friend Function IsThisMachine(server As String) As Boolean
            Dim s As String = If(server, "").Trim().TrimStart("\"c)
            Return s.Length = 0 OrElse s = "." OrElse s = "127.0.0.1" OrElse
                s.Equals("localhost", StringComparison.OrdinalIgnoreCase) OrElse
                s.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' The setting AUDIT_WMI_REMOTE, "host;user;password", when it names this server (and the
        ''' server is not already this machine by name): that host's name, user and password.
        ''' </summary>
        Friend Function RemoteLogon(server As String) As String()
            Dim v As String() = If(Environment.GetEnvironmentVariable("AUDIT_WMI_REMOTE"), "").Split(New Char() {";"c}, 3)
            If v.Length < 3 OrElse IsThisMachine(server) OrElse Not v(0).Trim().Equals(server.Trim().TrimStart("\"c), StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return v
        End Function

        Private Function NamespaceKey(ns As String) As String
            Return If(ns, "").Trim().Trim("\"c).Replace("/", "\")
        End Function

        Friend Function NamespaceExists(ns As String) As Boolean
            Return Schema.ContainsKey(NamespaceKey(ns))
        End Function

        ''' <summary>Converts a value to the .NET type WMI uses for the CIM type (DateTime as DMTF text).</summary>
        Friend Function ToCim(value As Object, type As CimType, isArray As Boolean) As Object
            If value Is Nothing OrElse isArray Then Return value
            Select Case type
                Case CimType.Boolean : Return Convert.ToBoolean(value, Inv)
                Case CimType.UInt8 : Return Convert.ToByte(value, Inv)
                Case CimType.UInt16 : Return Convert.ToUInt16(value, Inv)
                Case CimType.UInt32 : Return Convert.ToUInt32(value, Inv)
                Case CimType.UInt64 : Return Convert.ToUInt64(value, Inv)
                Case CimType.SInt16 : Return Convert.ToInt16(value, Inv)
                Case CimType.SInt32 : Return Convert.ToInt32(value, Inv)
                Case CimType.Real64 : Return Convert.ToDouble(value, Inv)
                Case CimType.DateTime
                    If TypeOf value Is DateTime Then Return Dmtf(CDate(value))
                    Return Convert.ToString(value, Inv)
                Case Else : Return Convert.ToString(value, Inv)
            End Select
        End Function

        ''' <summary>WMI's DMTF date-time text: yyyymmddHHMMSS.mmmmmm+UUU (offset in minutes).</summary>
        Private Function Dmtf(t As DateTime) As String
            Dim off As Integer = CInt(TimeZoneInfo.Local.GetUtcOffset(t).TotalMinutes)
            Return t.ToString("yyyyMMddHHmmss.ffffff", Inv) & If(off < 0, "-", "+") & Math.Abs(off).ToString("000", Inv)
        End Function

        Private Function Fail(code As ManagementStatus) As ManagementException
            Select Case code
                Case ManagementStatus.InvalidClass : Return New ManagementException(code, "Invalid class ")
                Case ManagementStatus.InvalidQuery : Return New ManagementException(code, "Invalid query ")
                Case ManagementStatus.Failed : Return New ManagementException(code, "Generic failure ")
                Case Else : Return New ManagementException(code, "Not found ")
            End Select
        End Function
#End Region

#Region "Queries"
        ''' <summary>Runs one WQL SELECT in a namespace of this machine.</summary>
        Friend Function Run(ns As String, wql As String) As List(Of ManagementBaseObject)
            ' Only a plain SELECT over one class parses here; ASSOCIATORS OF and REFERENCES OF
            ' queries raise InvalidQuery, though WQL accepts them.
            Dim m = Regex.Match(If(wql, ""), "^\s*SELECT\s+(.+?)\s+FROM\s+(\w+)(?:\s+WHERE\s+(.+?))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Throw Fail(ManagementStatus.InvalidQuery)
            Dim nsKey As String = NamespaceKey(ns)
            Dim cd As ClassDef = Nothing
            If Not Schema(nsKey).TryGetValue(m.Groups(2).Value, cd) Then Throw Fail(ManagementStatus.InvalidClass)

            Dim fields As New List(Of PropertyData)
            If m.Groups(1).Value.Trim() = "*" Then
                fields.AddRange(cd.Props)
            Else
                For Each f In m.Groups(1).Value.Split(","c)
                    Dim p As PropertyData = FindProp(cd, f.Trim())
                    If Not fields.Contains(p) Then fields.Add(p)
                Next
            End If

            ' WHERE: conditions "p = literal" or "p <> literal" joined by AND; strings compare ignoring case.
            Dim conds As New List(Of Tuple(Of PropertyData, Boolean, String))
            If m.Groups(3).Success Then
                For Each c In Regex.Split(m.Groups(3).Value, "\s+AND\s+", RegexOptions.IgnoreCase)
                    ' Each condition must be a property, one of =, <> or !=, and a literal. LIKE,
                    ' ISA, <, >, IS NULL and NOT raise InvalidQuery here, though WQL accepts them.
                    ' An OR is not recognised and is read as part of the literal.
                    Dim cm = Regex.Match(c, "^\s*(\w+)\s*(=|<>|!=)\s*(.+?)\s*$")
                    If Not cm.Success Then Throw Fail(ManagementStatus.InvalidQuery)
                    ' Values compare as text after conversion, so a numeric condition such as
                    ' Index = 01 matches nothing here, where WMI compares the numbers. A Boolean
                    ' condition such as IPEnabled = TRUE still matches, because True prints as
                    ' "True" and case is ignored.
                    conds.Add(Tuple.Create(FindProp(cd, cm.Groups(1).Value), cm.Groups(2).Value = "=", cm.Groups(3).Value.Trim("'"c, """"c)))
                Next
            End If

            Dim result As New List(Of ManagementBaseObject)
            ' A class defined with no reader, such as Win32_Service, Win32_DesktopMonitor,
            ' Win32_FloppyDrive or CIM_VideoControllerResolution, returns no instances here once
            ' its query has been checked. Windows, by contrast, lists every service under
            ' Win32_Service.
            If cd.Instances Is Nothing Then Return result
            Dim rows As List(Of Row)
            Try
                rows = cd.Instances()
            Catch ex As Exception
                ' A provider that cannot read the machine fails as a WMI provider does.
                Throw Fail(ManagementStatus.Failed)
            End Try
            For Each r In rows
                Dim keep As Boolean = True
                For Each c In conds
                    Dim v As Object = Nothing
                    r.TryGetValue(c.Item1.Name, v)
                    v = ToCim(v, c.Item1.Type, c.Item1.IsArray)
                    keep = keep AndAlso v IsNot Nothing AndAlso Not c.Item1.IsArray AndAlso
                        (String.Equals(Convert.ToString(v, Inv), c.Item3, StringComparison.OrdinalIgnoreCase) = c.Item2)
                Next
                If Not keep Then Continue For
                Dim mo As New ManagementObject(cd.Name, nsKey)
                For Each p In fields
                    Dim v As Object = Nothing
                    r.TryGetValue(p.Name, v)
                    mo.Properties.Add(New PropertyData(p.Name, p.Type, p.IsArray, ToCim(v, p.Type, p.IsArray)))
                Next
                result.Add(mo)
            Next
            Return result
        End Function

        Private Function FindProp(cd As ClassDef, name As String) As PropertyData
            Dim p As PropertyData = cd.Props.Find(Function(x) x.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
            If p Is Nothing Then Throw Fail(ManagementStatus.InvalidQuery)
            Return p
        End Function

        ''' <summary>The classes of a namespace (for a namespace path); no class here has subclasses.</summary>
        Friend Function Subclasses(ns As String, className As String, deep As Boolean) As List(Of ManagementBaseObject)
            Dim nsKey As String = NamespaceKey(ns)
            Dim result As New List(Of ManagementBaseObject)
            If Not String.IsNullOrEmpty(className) Then
                If Not Schema(nsKey).ContainsKey(className) Then Throw Fail(ManagementStatus.NotFound)
                Return result
            End If
            For Each cd In Schema(nsKey).Values
                Dim mc As New ManagementClass(Nothing, New ManagementPath("\\.\" & nsKey & ":" & cd.Name), Nothing)
                mc.NamespaceName = nsKey
                For Each p In cd.Props
                    mc.Properties.Add(New PropertyData(p.Name, p.Type, p.IsArray, Nothing))
                Next
                result.Add(mc)
            Next
            Return result
        End Function
#End Region

#Region "Reading the machine"
        Private Function NewRow(ParamArray nameValues As Object()) As Row
            Dim r As New Row(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To nameValues.Length - 2 Step 2
                r(CStr(nameValues(i))) = nameValues(i + 1)
            Next
            Return r
        End Function

        Private Function ReadText(path As String) As String
            Try
                If File.Exists(path) Then
                    Dim t As String = File.ReadAllText(path).Trim()
                    If t.Length > 0 Then Return t
                End If
            Catch
            End Try
            Return Nothing
        End Function

        Private Function ReadLines(path As String) As String()
            Try
                If File.Exists(path) Then Return File.ReadAllLines(path)
            Catch
            End Try
            Return New String() {}
        End Function

        ''' <summary>"key<sep>value" lines as a dictionary (values trimmed and unquoted).</summary>
        Private Function KeyValues(path As String, sep As Char) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each line In ReadLines(path)
                Dim i As Integer = line.IndexOf(sep)
                If i > 0 AndAlso Not line.TrimStart().StartsWith("#") Then d(line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim().Trim(""""c, "'"c)
            Next
            Return d
        End Function

        Private Function Field(d As Dictionary(Of String, String), key As String) As String
            Dim v As String = Nothing
            If d.TryGetValue(key, v) AndAlso v.Length > 0 Then Return v
            Return Nothing
        End Function

        ''' <summary>A /proc/meminfo figure in KB.</summary>
        Private Function MemKB(name As String) As ULong
            Dim v As String = Field(KeyValues("/proc/meminfo", ":"c), name)
            Return If(v Is Nothing, 0UL, ULong.Parse(v.Split(" "c)(0), Inv))
        End Function

        Private Function Dmi(name As String) As String
            Return ReadText("/sys/class/dmi/id/" & name)
        End Function

        Private Function Workgroup() As String
            Return If(Field(KeyValues("/etc/samba/smb.conf", "="c), "workgroup"), "WORKGROUP")
        End Function

        Private Function DnsDomain() As String
            For Each line In ReadLines("/etc/resolv.conf")
                Dim f = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length > 1 AndAlso (f(0) = "domain" OrElse f(0) = "search") Then Return f(1)
            Next
            Return Nothing
        End Function
#End Region

#Region "Computer, operating system, processor, memory"
        Private Function ComputerSystem() As List(Of Row)
            Dim packages As Integer = CpuInfo().Select(Function(b) If(Field(b, "physical id"), "0")).Distinct().Count()
            ' DomainRole 0 and PartOfDomain False are fixed here, so the machine always reports as
            ' a standalone workstation, while Windows reflects actual domain membership.
            Return New List(Of Row) From {NewRow(
                "Caption", Environment.MachineName, "Name", Environment.MachineName, "DNSHostName", Environment.MachineName,
                "Manufacturer", Dmi("sys_vendor"), "Model", Dmi("product_name"),
                "Domain", Workgroup(), "Workgroup", Workgroup(), "PartOfDomain", False, "DomainRole", 0,
                "TotalPhysicalMemory", MemKB("MemTotal") * 1024UL,
                "UserName", Environment.MachineName & "\" & Environment.UserName,
                "NumberOfProcessors", Math.Max(packages, 1), "NumberOfLogicalProcessors", Environment.ProcessorCount,
                "Status", "OK")}
        End Function

        Private Function ComputerSystemProduct() As List(Of Row)
            Dim list As New List(Of Row)
            If Directory.Exists("/sys/class/dmi/id") Then
                list.Add(NewRow("Caption", "Computer System Product", "Description", "Computer System Product",
                    "IdentifyingNumber", Dmi("product_serial"), "Name", Dmi("product_name"), "Vendor", Dmi("sys_vendor"),
                    "Version", Dmi("product_version"), "UUID", Dmi("product_uuid")))
            End If
            Return list
        End Function

        Private Function BaseBoard() As List(Of Row)
            Dim list As New List(Of Row)
            If Directory.Exists("/sys/class/dmi/id") Then
                list.Add(NewRow("Caption", "Base Board", "Name", "Base Board", "Tag", "Base Board", "Manufacturer", Dmi("board_vendor"),
                    "Product", Dmi("board_name"), "SerialNumber", Dmi("board_serial"), "Version", Dmi("board_version")))
            End If
            Return list
        End Function

        Private Function Bios() As List(Of Row)
            Dim list As New List(Of Row)
            If Directory.Exists("/sys/class/dmi/id") Then
                Dim released As DateTime, d As String = Dmi("bios_date")
                list.Add(NewRow("Caption", Dmi("bios_version"), "Description", Dmi("bios_version"), "Name", Dmi("bios_version"),
                    "Manufacturer", Dmi("bios_vendor"), "Version", Dmi("bios_version"), "SMBIOSBIOSVersion", Dmi("bios_version"),
                    "ReleaseDate", If(d IsNot Nothing AndAlso DateTime.TryParseExact(d, "MM/dd/yyyy", Inv, DateTimeStyles.None, released), CObj(released), Nothing),
                    "SerialNumber", Dmi("product_serial"), "Status", "OK"))
            End If
            Return list
        End Function

        Private Function OperatingSystem() As List(Of Row)
            Dim rel = KeyValues("/etc/os-release", "="c)
            Dim uptime As String = ReadText("/proc/uptime")
            Dim boot As Object = Nothing
            If uptime IsNot Nothing Then boot = DateTime.Now.AddSeconds(-Double.Parse(uptime.Split(" "c)(0), Inv))
            Dim installed As Object = Nothing
            If File.Exists("/etc/machine-id") Then installed = File.GetLastWriteTime("/etc/machine-id")
            Dim memTotal As ULong = MemKB("MemTotal"), swapTotal As ULong = MemKB("SwapTotal"), swapFree As ULong = MemKB("SwapFree")
            Dim memFree As ULong = MemKB("MemAvailable")
            If memFree = 0 Then memFree = MemKB("MemFree")
            Dim processes As Integer = 0
            Try
                processes = Directory.GetDirectories("/proc").Count(Function(p) Path.GetFileName(p).All(AddressOf Char.IsDigit))
            Catch
            End Try
            ' Version is the kernel release and BuildNumber the os-release VERSION_ID, not a
            ' Windows version and build number. WindowsDirectory, SystemDirectory, CSDVersion,
            ' RegisteredUser and CountryCode are never filled and come back null.
            Return New List(Of Row) From {NewRow(
                "Caption", If(Field(rel, "PRETTY_NAME"), "Linux"), "Name", If(Field(rel, "PRETTY_NAME"), "Linux"), "CSName", Environment.MachineName,
                "Version", ReadText("/proc/sys/kernel/osrelease"), "BuildNumber", Field(rel, "VERSION_ID"),
                "BuildType", ReadText("/proc/sys/kernel/version"), "SerialNumber", ReadText("/etc/machine-id"),
                "FreePhysicalMemory", memFree, "TotalVisibleMemorySize", memTotal,
                "TotalVirtualMemorySize", memTotal + swapTotal, "FreeVirtualMemory", memFree + swapFree, "FreeSpaceInPagingFiles", swapFree,
                "InstallDate", installed, "LastBootUpTime", boot, "LocalDateTime", DateTime.Now,
                "OSLanguage", CultureInfo.CurrentCulture.LCID, "OSArchitecture", If(Environment.Is64BitOperatingSystem, "64-bit", "32-bit"),
                "NumberOfProcesses", processes,
                "ProductType", If(Directory.Exists("/usr/share/xsessions"), 1, 3), "Status", "OK")}
        End Function

        ''' <summary>/proc/cpuinfo as one dictionary per logical processor.</summary>
        Private Function CpuInfo() As List(Of Dictionary(Of String, String))
            Dim blocks As New List(Of Dictionary(Of String, String))
            Dim cur As Dictionary(Of String, String) = Nothing
            For Each line In ReadLines("/proc/cpuinfo").Concat(New String() {""})
                Dim i As Integer = line.IndexOf(":"c)
                If i < 0 Then
                    If cur IsNot Nothing AndAlso cur.Count > 0 Then blocks.Add(cur)
                    cur = Nothing
                Else
                    If cur Is Nothing Then cur = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    cur(line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim()
                End If
            Next
            Return blocks.Where(Function(b) b.ContainsKey("processor")).ToList()
        End Function

        Private Function CacheKB(cpu As String, level As Integer) As Object
            Dim dir As String = "/sys/devices/system/cpu/" & cpu & "/cache"
            If Not Directory.Exists(dir) Then Return Nothing
            For Each idx In Directory.GetDirectories(dir, "index*")
                Dim size As String = ReadText(idx & "/size")
                If ReadText(idx & "/level") = CStr(level) AndAlso size IsNot Nothing AndAlso size.EndsWith("K") Then Return UInteger.Parse(size.TrimEnd("K"c), Inv)
            Next
            Return Nothing
        End Function

        Private Function Processors() As List(Of Row)
            Dim list As New List(Of Row)
            For Each pkg In CpuInfo().GroupBy(Function(b) If(Field(b, "physical id"), "0"))
                Dim b = pkg.First()
                Dim cpu As String = "cpu" & Field(b, "processor")
                Dim vendor As String = If(Field(b, "vendor_id"), Field(b, "CPU implementer"))
                Dim name As String = If(Field(b, "model name"), If(Field(b, "Processor"), Field(b, "cpu model")))
                Dim arch As String = If(vendor = "GenuineIntel", If(Environment.Is64BitOperatingSystem, "Intel64", "x86"),
                                     If(vendor = "AuthenticAMD", If(Environment.Is64BitOperatingSystem, "AMD64", "x86"), RuntimeInformation.OSArchitecture.ToString()))
                Dim description As String = If(Field(b, "cpu family") Is Nothing, If(name, arch),
                    arch & " Family " & Field(b, "cpu family") & " Model " & Field(b, "model") & " Stepping " & Field(b, "stepping"))
                Dim mhz As Object = Nothing
                If Field(b, "cpu MHz") IsNot Nothing Then mhz = Math.Round(Double.Parse(Field(b, "cpu MHz"), Inv))
                Dim maxKHz As String = ReadText("/sys/devices/system/cpu/" & cpu & "/cpufreq/cpuinfo_max_freq")
                Dim archCode As Integer
                Select Case RuntimeInformation.OSArchitecture
                    Case Architecture.X86 : archCode = 0
                    Case Architecture.Arm : archCode = 5
                    Case Architecture.Arm64 : archCode = 12
                    ' Any other architecture is reported with code 9, the x64 value, because there
                    ' is no other case here.
                    Case Else : archCode = 9
                End Select
                ' SocketDesignation, ProcessorId and UniqueId are always null here, where Windows
                ' fills SocketDesignation and, on x86, ProcessorId.
                list.Add(NewRow("DeviceID", "CPU" & list.Count, "SocketDesignation", Nothing, "Manufacturer", vendor, "Name", name,
                    "Caption", description, "Description", description,
                    "Version", If(Field(b, "model") Is Nothing, Nothing, "Model " & Field(b, "model") & ", Stepping " & Field(b, "stepping")),
                    "CurrentClockSpeed", mhz, "MaxClockSpeed", If(maxKHz Is Nothing, mhz, CObj(ULong.Parse(maxKHz, Inv) \ 1000UL)),
                    "L2CacheSize", CacheKB(cpu, 2), "L3CacheSize", CacheKB(cpu, 3),
                    "NumberOfCores", If(Field(b, "cpu cores"), CStr(pkg.Count())), "NumberOfLogicalProcessors", pkg.Count(),
                    "Architecture", archCode, "AddressWidth", If(Environment.Is64BitOperatingSystem, 64, 32),
                    "DataWidth", If(Environment.Is64BitOperatingSystem, 64, 32), "Status", "OK"))
            Next
            Return list
        End Function

        Private Function LogicalMemory() As List(Of Row)
            Dim total As ULong = MemKB("MemTotal"), swap As ULong = MemKB("SwapTotal")
            Return New List(Of Row) From {NewRow("Name", "LogicalMemoryConfiguration", "Caption", "Logical Memory Configuration",
                "Description", "Logical Memory Configuration", "SettingID", "LogicalMemoryConfiguration",
                "TotalPhysicalMemory", total, "TotalPageFileSpace", swap, "TotalVirtualMemory", total + swap,
                "AvailableVirtualMemory", MemKB("MemAvailable") + MemKB("SwapFree"))}
        End Function

        Private Function PageFiles() As List(Of Row)
            Dim list As New List(Of Row)
            For Each line In ReadLines("/proc/swaps").Skip(1)
                Dim f = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length < 4 Then Continue For
                list.Add(NewRow("Name", f(0), "Caption", f(0), "Description", f(0),
                    "AllocatedBaseSize", ULong.Parse(f(2), Inv) \ 1024UL, "CurrentUsage", ULong.Parse(f(3), Inv) \ 1024UL))
            Next
            Return list
        End Function

        ''' <summary>Memory devices (SMBIOS structure type 17) from the firmware's table, when it can be read.</summary>
        Private Function PhysicalMemory() As List(Of Row)
            Try
                ' The firmware table is normally readable only by root, so other users get no
                ' instances here, while Windows lists the memory devices to a standard user.
                Return MemoryDevices(File.ReadAllBytes("/sys/firmware/dmi/tables/DMI"))
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
            Return New List(Of Row)
        End Function

        Friend Function MemoryDevices(t As Byte()) As List(Of Row)
            Dim list As New List(Of Row)
            Dim i As Integer = 0
            While i + 4 <= t.Length
                Dim type As Byte = t(i), len As Integer = t(i + 1)
                If len < 4 OrElse type = 127 Then Exit While
                ' The strings follow the formatted part and end with two zero bytes.
                Dim strings As New List(Of String), j As Integer = i + len
                While j < t.Length AndAlso t(j) <> 0
                    Dim e As Integer = Array.IndexOf(t, CByte(0), j)
                    If e < 0 Then e = t.Length
                    strings.Add(System.Text.Encoding.ASCII.GetString(t, j, e - j).Trim())
                    j = e + 1
                End While
                Dim nextStruct As Integer = If(j = i + len, j + 2, j + 1)
                If type = 17 AndAlso len >= &H15 Then
                    Dim w = Function(o As Integer) CInt(BitConverter.ToUInt16(t, i + o))
                    Dim str = Function(o As Integer) If(len > o AndAlso t(i + o) > 0 AndAlso t(i + o) <= strings.Count, strings(t(i + o) - 1), Nothing)
                    Dim size As Integer = w(&HC)
                    If size <> 0 AndAlso size <> &HFFFF Then
                        Dim bytes As ULong
                        If size = &H7FFF AndAlso len >= &H20 Then
                            bytes = CULng(BitConverter.ToUInt32(t, i + &H1C)) * 1048576UL
                        ElseIf (size And &H8000) <> 0 Then
                            bytes = CULng(size And &H7FFF) * 1024UL
                        Else
                            bytes = CULng(size) * 1048576UL
                        End If
                        ' Only SIMM, DIMM, RIMM and SODIMM are translated to Win32 form-factor
                        ' codes. Every other SMBIOS form factor is reported as 0 (Unknown) here.
                        Dim ff As Integer = 0
                        Select Case t(i + &HE)
                            Case 3 : ff = 7   ' SIMM
                            Case 9 : ff = 8   ' DIMM
                            Case &HC : ff = 11 ' RIMM
                            Case &HD : ff = 12 ' SODIMM
                        End Select
                        list.Add(NewRow("Caption", "Physical Memory", "Description", "Physical Memory", "Tag", "Physical Memory " & list.Count,
                            "Capacity", bytes, "DataWidth", If(w(&HA) = &HFFFF, Nothing, CObj(w(&HA))), "FormFactor", ff,
                            "DeviceLocator", str(&H10), "BankLabel", str(&H11),
                            "Speed", If(len > &H16 AndAlso w(&H15) > 0, CObj(w(&H15)), Nothing),
                            "Manufacturer", str(&H17), "SerialNumber", str(&H18), "PartNumber", str(&H1A)))
                    End If
                End If
                i = nextStruct
            End While
            Return list
        End Function
#End Region

#Region "Disks"
        Private Function LogicalDisks() As List(Of Row)
            Dim list As New List(Of Row)
            For Each d In DriveInfo.GetDrives()
                Try
                    Dim type As Integer, description As String
                    Select Case d.DriveType
                        Case DriveType.Fixed : type = 3 : description = "Local Fixed Disk"
                        Case DriveType.Removable : type = 2 : description = "Removable Disk"
                        Case DriveType.Network : type = 4 : description = "Network Connection"
                        Case DriveType.CDRom : type = 5 : description = "CD-ROM Disc"
                        Case Else : Continue For
                    End Select
                    If Not d.IsReady Then Continue For
                    ' DeviceID, Caption and Name are mount points such as "/" here, never drive
                    ' letters such as "C:". VolumeSerialNumber and ProviderName stay null. Drives
                    ' that are not ready, such as an empty CD-ROM, are left out, whereas Windows
                    ' lists them with a null Size.
                    list.Add(NewRow("DeviceID", d.Name, "Caption", d.Name, "Name", d.Name, "FileSystem", d.DriveFormat,
                        "FreeSpace", d.TotalFreeSpace, "Size", d.TotalSize, "Description", description,
                        "VolumeName", d.VolumeLabel, "Compressed", False, "DriveType", type))
                Catch
                End Try
            Next
            Return list
        End Function

        ''' <summary>Block devices backed by hardware (/sys/block/X/device): no loop, RAM or zram devices.</summary>
        Private Function DiskDrives() As List(Of Row)
            Dim list As New List(Of Row)
            If Not Directory.Exists("/sys/block") Then Return list
            For Each sysDir In Directory.GetDirectories("/sys/block").OrderBy(Function(x) x)
                If Not Directory.Exists(sysDir & "/device") Then Continue For
                Dim name As String = Path.GetFileName(sysDir)
                Dim sectors As ULong = ULong.Parse(If(ReadText(sysDir & "/size"), "0"), Inv)
                Dim bps As UInteger = UInteger.Parse(If(ReadText(sysDir & "/queue/logical_block_size"), "512"), Inv)
                Dim model As String = ReadText(sysDir & "/device/model")
                Dim vendor As String = ReadText(sysDir & "/device/vendor")
                If vendor IsNot Nothing AndAlso Not vendor.StartsWith("0x") AndAlso model IsNot Nothing Then model = vendor & " " & model
                ' DeviceID is the /dev node, such as /dev/sda, not \\.\PHYSICALDRIVE0 as on
                ' Windows. The geometry properties SectorsPerTrack, TotalCylinders, TotalHeads,
                ' TotalTracks and TracksPerCylinder stay null here.
                list.Add(NewRow("DeviceID", "/dev/" & name, "Caption", If(model, name), "Index", list.Count, "Model", model,
                    "MediaType", If(ReadText(sysDir & "/removable") = "1", "Removable Media", "Fixed hard disk media"),
                    "Size", sectors * 512UL, "BytesPerSector", bps, "TotalSectors", sectors * 512UL \ bps,
                    "Partitions", Directory.GetDirectories(sysDir, name & "*").Length,
                    "SerialNumber", If(ReadText(sysDir & "/device/serial"), ReadText(sysDir & "/serial")), "Status", "OK"))
            Next
            Return list
        End Function

        Private Function CDROMDrives() As List(Of Row)
            Dim list As New List(Of Row)
            For Each line In ReadLines("/proc/sys/dev/cdrom/info")
                If Not line.StartsWith("drive name:") Then Continue For
                For Each n In line.Substring(11).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim model As String = ReadText("/sys/block/" & n & "/device/model")
                    list.Add(NewRow("DeviceID", "/dev/" & n, "Drive", "/dev/" & n, "Id", "/dev/" & n, "Name", If(model, n), "Caption", If(model, n),
                        "Description", "CD-ROM Drive", "MediaType", "CD-ROM", "Status", "OK", "SystemName", Environment.MachineName))
                Next
            Next
            Return list
        End Function
#End Region

#Region "Network"
        Private Function SysNet(nic As NetworkInterface, file As String) As String
            Return ReadText("/sys/class/net/" & nic.Name & "/" & file)
        End Function

        Private Function NicIndex(nic As NetworkInterface) As Integer
            Dim s As String = SysNet(nic, "ifindex")
            Return If(s Is Nothing, 0, Integer.Parse(s, Inv))
        End Function

        ''' <summary>The kernel driver of an interface, from its device's uevent (e.g. virtio_net, e1000e).</summary>
        Private Function NicDriver(nic As NetworkInterface) As String
            Dim d = KeyValues("/sys/class/net/" & nic.Name & "/device/uevent", "="c)
            Return If(Field(d, "DRIVER"), nic.Name)
        End Function

        Private Function Mac(nic As NetworkInterface) As String
            Dim b As Byte() = nic.GetPhysicalAddress().GetAddressBytes()
            If b.Length = 0 OrElse b.All(Function(x) x = 0) Then Return Nothing
            Return String.Join(":", b.Select(Function(x) x.ToString("X2", Inv)))
        End Function

        Private Function Nics() As List(Of NetworkInterface)
            Return NetworkInterface.GetAllNetworkInterfaces().Where(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Loopback).OrderBy(AddressOf NicIndex).ToList()
        End Function

        Private Function NetworkAdapters() As List(Of Row)
            Dim list As New List(Of Row)
            For Each nic In Nics()
                Dim idx As Integer = NicIndex(nic)
                Dim adapterType As String = Nothing
                If Directory.Exists("/sys/class/net/" & nic.Name & "/wireless") OrElse nic.NetworkInterfaceType = NetworkInterfaceType.Wireless80211 Then
                    adapterType = "Wireless"
                ElseIf SysNet(nic, "type") = "1" Then
                    adapterType = "Ethernet 802.3"
                End If
                Dim product As String = NicDriver(nic)
                ' Name, ProductName and Description carry the kernel driver name (or the interface
                ' name) rather than the adapter's product name. Manufacturer, InstallDate and
                ' Status stay null here.
                list.Add(NewRow("DeviceID", CStr(idx), "Index", idx, "InterfaceIndex", idx, "MACAddress", Mac(nic),
                    "ProductName", product, "Name", product, "Description", product,
                    "Caption", "[" & idx.ToString("00000000", Inv) & "] " & product, "AdapterType", adapterType,
                    "NetConnectionID", nic.Name, "ConfigManagerErrorCode", 0,
                    "NetConnectionStatus", If(nic.OperationalStatus = OperationalStatus.Up, 2, If(SysNet(nic, "operstate") = "lowerlayerdown", 7, 0)),
                    "NetEnabled", nic.OperationalStatus = OperationalStatus.Up,
                    "PhysicalAdapter", Directory.Exists("/sys/class/net/" & nic.Name & "/device"),
                    "Speed", If(nic.Speed > 0, CObj(nic.Speed), Nothing)))
            Next
            Return list
        End Function

        ''' <summary>The netmask of an IPv4 address: the longest directly connected route that holds it.</summary>
        Private Function Ipv4Mask(nic As NetworkInterface, a As IPAddress) As String
            Dim addr As UInteger = BitConverter.ToUInt32(a.GetAddressBytes(), 0)
            Dim best As UInteger = 0, found As Boolean = False
            For Each line In ReadLines("/proc/net/route").Skip(1)
                Dim f = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length < 8 OrElse f(0) <> nic.Name OrElse Convert.ToUInt32(f(2), 16) <> 0 Then Continue For
                Dim dest As UInteger = Convert.ToUInt32(f(1), 16), mask As UInteger = Convert.ToUInt32(f(7), 16)
                If mask <> 0 AndAlso (addr And mask) = dest AndAlso (Not found OrElse BitCount(mask) > BitCount(best)) Then best = mask : found = True
            Next
            Return If(found, New IPAddress(BitConverter.GetBytes(best)).ToString(), Nothing)
        End Function

        Private Function BitCount(v As UInteger) As Integer
            Dim n As Integer = 0
            While v <> 0
                n += CInt(v And 1UI) : v >>= 1
            End While
            Return n
        End Function

        ''' <summary>The prefix length of an IPv6 address, from /proc/net/if_inet6.</summary>
        Private Function Ipv6Prefix(a As IPAddress) As String
            Dim hex As String = String.Concat(a.GetAddressBytes().Select(Function(x) x.ToString("x2", Inv)))
            For Each line In ReadLines("/proc/net/if_inet6")
                Dim f = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length >= 3 AndAlso f(0) = hex Then Return Convert.ToInt32(f(2), 16).ToString(Inv)
            Next
            Return Nothing
        End Function

        Private Function Strings(items As IEnumerable(Of String)) As String()
            Dim a As String() = items.Where(Function(x) x IsNot Nothing).ToArray()
            Return If(a.Length = 0, Nothing, a)
        End Function

        Private Function NetworkConfigurations() As List(Of Row)
            Dim list As New List(Of Row)
            For Each nic In Nics()
                Dim idx As Integer = NicIndex(nic)
                Dim ip = nic.GetIPProperties()
                Dim addrs = ip.UnicastAddresses.Select(Function(u) u.Address).OrderBy(Function(x) If(x.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork, 0, 1)).ToList()
                Dim dhcp As Boolean = False
                Try
                    dhcp = ip.GetIPv4Properties().IsDhcpEnabled
                Catch
                End Try
                Dim dhcpServer As String = Nothing
                Try
                    dhcpServer = ip.DhcpServerAddresses.Select(Function(x) x.ToString()).FirstOrDefault()
                Catch
                End Try
                Dim gateways As String() = Nothing
                Try
                    gateways = Strings(ip.GatewayAddresses.Select(Function(g) g.Address.ToString()))
                Catch
                End Try
                Dim product As String = NicDriver(nic)
                ' SettingID is the interface name here, where Windows gives the adapter's GUID.
                ' The WINS servers and the DHCP lease times stay null.
                list.Add(NewRow("Index", idx, "InterfaceIndex", idx, "Description", product,
                    "Caption", "[" & idx.ToString("00000000", Inv) & "] " & product, "SettingID", nic.Name, "ServiceName", product,
                    "MACAddress", Mac(nic), "IPEnabled", addrs.Count > 0,
                    "IPAddress", Strings(addrs.Select(Function(x) x.ToString().Split("%"c)(0))),
                    "IPSubnet", Strings(addrs.Select(Function(x) If(If(x.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork, Ipv4Mask(nic, x), Ipv6Prefix(x)), ""))),
                    "DefaultIPGateway", gateways, "DHCPEnabled", dhcp, "DHCPServer", dhcpServer,
                    "DNSHostName", Environment.MachineName, "DNSDomain", DnsDomain(),
                    "DNSServerSearchOrder", Strings(ip.DnsAddresses.Select(Function(x) x.ToString()))))
            Next
            Return list
        End Function
#End Region

#Region "Devices"
        ''' <summary>/proc/bus/input/devices: one dictionary (N: name, H: handlers, S: sysfs) per device.</summary>
        Private Function InputDevices() As List(Of Dictionary(Of String, String))
            Dim list As New List(Of Dictionary(Of String, String))
            Dim cur As New Dictionary(Of String, String)
            For Each line In ReadLines("/proc/bus/input/devices").Concat(New String() {""})
                If line.Trim().Length = 0 Then
                    If cur.Count > 0 Then list.Add(cur)
                    cur = New Dictionary(Of String, String)
                ElseIf line.Length > 3 Then
                    Dim v As String = line.Substring(3).Trim()
                    Dim eq As Integer = v.IndexOf("="c)
                    cur(line.Substring(0, 1) & If(eq > 0, v.Substring(0, eq), "")) = If(eq > 0, v.Substring(eq + 1).Trim(""""c), v)
                End If
            Next
            Return list
        End Function

        Private Function Keyboards() As List(Of Row)
            ' DeviceID is the input device's sysfs path, not a Plug and Play device ID as on
            ' Windows. Layout and NumberOfFunctionKeys stay null here.
            Return InputDevices().Where(Function(d) Field(d, "HHandlers") IsNot Nothing AndAlso (" " & d("HHandlers") & " ").Contains(" kbd ") AndAlso
                                             If(Field(d, "NName"), "").IndexOf("keyboard", StringComparison.OrdinalIgnoreCase) >= 0).
                Select(Function(d) NewRow("Name", d("NName"), "Caption", d("NName"), "Description", d("NName"), "DeviceID", Field(d, "SSysfs"),
                                          "Status", "OK", "SystemName", Environment.MachineName)).ToList()
        End Function

        Private Function PointingDevices() As List(Of Row)
            Return InputDevices().Where(Function(d) Field(d, "HHandlers") IsNot Nothing AndAlso Regex.IsMatch(d("HHandlers"), "\bmouse\d")).
                Select(Function(d) NewRow("Name", d("NName"), "Caption", d("NName"), "Description", d("NName"), "HardwareType", d("NName"),
                                          "DeviceID", Field(d, "SSysfs"), "Status", "OK")).ToList()
        End Function

        Private Function SoundDevices() As List(Of Row)
            Dim list As New List(Of Row)
            For Each line In ReadLines("/proc/asound/cards")
                Dim m = Regex.Match(line, "^\s*(\d+)\s+\[[^\]]*\]:\s*(.*?)\s+-\s+(.*)$")
                If m.Success Then list.Add(NewRow("DeviceID", "card" & m.Groups(1).Value, "Name", m.Groups(3).Value.Trim(), "ProductName", m.Groups(3).Value.Trim(),
                    "Caption", m.Groups(3).Value.Trim(), "Description", m.Groups(2).Value, "ConfigManagerErrorCode", 0, "Status", "OK"))
            Next
            Return list
        End Function

        ''' <summary>PCI functions whose class code starts with the prefix (0x03 display, 0x0c03 USB).</summary>
        Private Function PciDevices(classPrefix As String) As List(Of Row)
            Dim list As New List(Of Row)
            If Not Directory.Exists("/sys/bus/pci/devices") Then Return list
            For Each sysDir In Directory.GetDirectories("/sys/bus/pci/devices").OrderBy(Function(x) x)
                If Not If(ReadText(sysDir & "/class"), "").StartsWith(classPrefix, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim ven As String = If(ReadText(sysDir & "/vendor"), "0x0000").Substring(2).ToUpperInvariant()
                Dim dev As String = If(ReadText(sysDir & "/device"), "0x0000").Substring(2).ToUpperInvariant()
                Dim driver As String = Field(KeyValues(sysDir & "/uevent", "="c), "DRIVER")
                Dim name As String = "PCI device " & ven & ":" & dev & If(driver Is Nothing, "", " (" & driver & ")")
                ' Only the name, IDs and driver are filled. CurrentHorizontalResolution,
                ' CurrentVerticalResolution, AdapterRAM, DriverDate and the other display
                ' properties stay null here, whereas Windows fills them for an active display
                ' adapter.
                list.Add(NewRow("DeviceID", Path.GetFileName(sysDir), "PNPDeviceID", "PCI\VEN_" & ven & "&DEV_" & dev & "\" & Path.GetFileName(sysDir),
                    "Name", name, "Caption", name, "Description", name, "InstalledDisplayDrivers", driver, "Status", "OK"))
            Next
            Return list
        End Function

        ''' <summary>CUPS queues from /etc/cups/printers.conf.</summary>
        Private Function Printers() As List(Of Row)
            Dim list As New List(Of Row)
            Dim cur As Row = Nothing
            For Each line In ReadLines("/etc/cups/printers.conf")
                Dim m = Regex.Match(line.Trim(), "^<(Default)?Printer\s+(.+)>$")
                If m.Success Then
                    cur = NewRow("Name", m.Groups(2).Value, "Caption", m.Groups(2).Value, "Default", m.Groups(1).Success, "Local", True, "Status", "OK")
                    list.Add(cur)
                ElseIf cur IsNot Nothing Then
                    Dim f = line.Trim().Split(New Char() {" "c}, 2)
                    If f.Length = 2 AndAlso f(0) = "DeviceURI" Then cur("PortName") = f(1)
                    If f.Length = 2 AndAlso f(0) = "MakeModel" Then cur("DriverName") = f(1)
                    If f.Length = 2 AndAlso f(0) = "State" AndAlso f(1) = "Stopped" Then cur("Status") = "Error"
                End If
            Next
            Return list
        End Function

        Private Function SystemDrivers() As List(Of Row)
            ' Rows are the loaded kernel modules: StartMode and PathName stay null and every
            ' module counts as a kernel driver. Windows, by contrast, lists each installed driver
            ' service whether it is running or not.
            Return ReadLines("/proc/modules").Select(Function(l) l.Split(" "c)).Where(Function(f) f.Length >= 5).
                Select(Function(f) NewRow("Name", f(0), "DisplayName", f(0), "Caption", f(0), "Description", f(0), "ServiceType", "Kernel Driver",
                                          "Started", f(4) = "Live", "State", If(f(4) = "Live", "Running", f(4)), "Status", "OK")).ToList()
        End Function
#End Region

#Region "Accounts, environment, software"
        ''' <summary>Local accounts from /etc/passwd; a nologin or false shell is a disabled account.</summary>
        Private Function UserAccounts() As List(Of Row)
            Dim list As New List(Of Row)
            For Each line In ReadLines("/etc/passwd")
                Dim f = line.Split(":"c)
                If f.Length < 7 Then Continue For
                Dim disabled As Boolean = f(6).EndsWith("nologin") OrElse f(6).EndsWith("false")
                ' The SID is built from the numeric uid (uid 1000 gives S-1-22-1-1000), not a
                ' Windows account SID. PasswordChangeable and PasswordExpires are fixed at True
                ' and False, and system accounts appear alongside user accounts.
                list.Add(NewRow("Name", f(0), "Domain", Environment.MachineName, "Caption", Environment.MachineName & "\" & f(0),
                    "FullName", f(4).Split(","c)(0), "Description", f(4), "Disabled", disabled, "LocalAccount", True,
                    "PasswordChangeable", True, "PasswordExpires", False, "SID", "S-1-22-1-" & f(2), "Status", If(disabled, "Degraded", "OK")))
            Next
            Return list
        End Function

        ''' <summary>System-wide variables from /etc/environment (the process's own environment stays private).</summary>
        Private Function EnvironmentVariables() As List(Of Row)
            Return KeyValues("/etc/environment", "="c).Select(Function(kv) NewRow("Name", kv.Key, "VariableValue", kv.Value, "SystemVariable", True,
                "UserName", "<SYSTEM>", "Caption", "<SYSTEM>\" & kv.Key, "Description", "<SYSTEM>\" & kv.Key, "Status", "OK")).ToList()
        End Function

        ''' <summary>Installed packages from dpkg's status file; install time from the package's file list.</summary>
        Private Function Products() As List(Of Row)
            Dim list As New List(Of Row)
            Dim pkg As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each line In ReadLines("/var/lib/dpkg/status").Concat(New String() {""})
                If line.Length = 0 Then
                    If If(Field(pkg, "Status"), "").EndsWith(" installed") AndAlso Field(pkg, "Package") IsNot Nothing Then
                        Dim name As String = pkg("Package")
                        Dim info As String = "/var/lib/dpkg/info/" & name & ".list"
                        If Not File.Exists(info) Then info = "/var/lib/dpkg/info/" & name & ":" & Field(pkg, "Architecture") & ".list"
                        Dim installed As Object = Nothing
                        If File.Exists(info) Then installed = File.GetLastWriteTime(info)
                        ' IdentifyingNumber is the package name and architecture rather than the
                        ' product code GUID that Windows Installer gives. InstallState is always
                        ' 5, the installed code.
                        list.Add(NewRow("Name", name, "Caption", name, "Description", Field(pkg, "Description"), "Version", Field(pkg, "Version"),
                            "Vendor", If(Field(pkg, "Maintainer"), "").Split("<"c)(0).Trim(), "InstallState", 5,
                            "IdentifyingNumber", name & ":" & Field(pkg, "Architecture"),
                            "InstallDate", If(installed Is Nothing, Nothing, CDate(installed).ToString("yyyyMMdd", Inv)), "InstallDate2", installed))
                    End If
                    pkg.Clear()
                ElseIf Not Char.IsWhiteSpace(line(0)) AndAlso line.IndexOf(":"c) > 0 Then
                    pkg(line.Substring(0, line.IndexOf(":"c))) = line.Substring(line.IndexOf(":"c) + 1).Trim()
                End If
            Next
            Return list
        End Function
#End Region

    End Module

End Namespace
