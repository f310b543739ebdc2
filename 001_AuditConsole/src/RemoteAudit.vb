Imports Microsoft.VisualBasic
Imports System
Imports System.Threading
Imports System.Management
Imports System.Xml

''' <summary>
''' Holds one target machine, its credentials and the caller's XmlDocument, and fills that document
''' in one pass of DoWMIAudit. CreateXMLHeader writes the header, CIMV2 WMI queries add hardware and
''' operating system rows, WMIRegAccess supplies the software, Vista-readiness and chosen registry
''' rows, and the SecurityCenter namespace plus the registry supply the security rows. Progress goes
''' out through StatChanged and completion through the AuditComplete callback. The caller then reads
''' Result, AccessDenied and WMINotInstalled. CreateXMLHeader appends a root element, so each audit
''' needs a document that has no root yet.
''' </summary>
Public Class RemoteAudit

#Region "Attributes"
    Const cMyClass As String = "RemoteAudit."
    ''' <summary>
    ''' Empty after a successful audit. Otherwise it holds "Abort Requested" or the message of the
    ''' exception that stopped the audit. DoWMIAudit clears it at the start, so it is only
    ''' meaningful once the completion callback has fired.
    ''' </summary>
    Public Result As String
    ''' <summary>
    ''' Invoked once at the end of DoWMIAudit whatever the outcome, unless a thread abort ends the
    ''' method first. It may be Nothing, in which case nothing is called.
    ''' </summary>
    Private m_CallBackMethod As AuditComplete
    ''' <summary>
    ''' Starts as the name given to the constructor. DoWMIAudit replaces it with the name WMI
    ''' reports, and every later WMIRegAccess.Open call uses that replaced value.
    ''' </summary>
    Private m_SystemName As String
    Private m_UserName As String
    Private m_Password As String
    ''' <summary>
    ''' The caller's document, held by reference and filled in place. Every node in this class is
    ''' created from it, so that node can be appended to its tree.
    ''' </summary>
    Private m_XmlDoc As XmlDocument
    Private m_AssetType As String
    Private m_AssetId As String
    ''' <summary>
    ''' The current audit phase, such as "Connect", "Hardware", "Software" or "Security". It is sent
    ''' with every status event.
    ''' </summary>
    Private m_Section As String
    ''' <summary>
    ''' The WMI class, or the output element name, that the most recent helper started on. Each
    ''' helper sets it before it raises its status event.
    ''' </summary>
    Private m_Item As String
    ''' <summary>
    ''' Passed unchanged as the maximum in every RemoteAuditEventArgs. Nothing in this class checks
    ''' m_Progress against it.
    ''' </summary>
    Private m_MaxProgress As Integer
    ''' <summary>
    ''' Incremented by one at the start of each query helper and of the software, security and
    ''' second Vista steps. A fallback retry counts again, so one logical query can add two.
    ''' </summary>
    Private m_Progress As Integer
    Private m_MiniAudit As Boolean = False
    ''' <summary>
    ''' Polled by DoWMIAudit between groups of queries. Setting it does not interrupt a query that
    ''' is already running.
    ''' </summary>
    Private m_Abort As Boolean = False
    Private m_AccessDenied As Boolean = False
    Private m_WMINotInstalled As Boolean = False
    ''' <summary>
    ''' Rows of three columns: hive name, subkey path, and a value name or "*". CollectRegKeys reads
    ''' them after the software inventory.
    ''' </summary>
    Private m_RegKeyToCollect As DataTable
#End Region
#Region "Properties"
    ''' <summary>
    ''' Must be assigned before DoWMIAudit to collect extra registry values. When it is Nothing,
    ''' CollectRegKeys returns without doing any work.
    ''' </summary>
    Public Property RegKeyToCollect() As DataTable
        Get
            Return m_RegKeyToCollect
        End Get
        Set(ByVal Value As DataTable)
            m_RegKeyToCollect = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads the current asset id. During an audit this becomes the domain-qualified name built
    ''' from WMI, so reading it after completion gives the form written into the document.
    ''' </summary>
    Public Property AssetId() As String
        Get
            Return m_AssetId
        End Get
        Set(ByVal Value As String)
            m_AssetId = Value
        End Set
    End Property
    ''' <summary>
    ''' When True, only a reduced set is gathered: Win32_ComputerSystem, processor, IP-enabled
    ''' adapter configuration, operating system, baseboard, and the registry-based auto-update and
    ''' firewall rows. Software, registry keys, devices and SecurityCenter products are skipped.
    ''' </summary>
    Public Property MiniAudit() As Boolean
        Get
            Return m_MiniAudit
        End Get
        Set(ByVal Value As Boolean)
            m_MiniAudit = Value
        End Set
    End Property
    ''' <summary>
    ''' The last check is made just before the software inventory, so the software, network
    ''' clean-up, registry key and security steps always run to the end once they have started.
    ''' </summary>
    Public Property Abort() As Boolean
        Get
            Return m_Abort
        End Get
        Set(ByVal Value As Boolean)
            m_Abort = Value
        End Set
    End Property
    ''' <summary>
    ''' True only when an UnauthorizedAccessException reached DoWMIAudit's outer handler, typically
    ''' from refused credentials at Connect.
    ''' </summary>
    Public ReadOnly Property AccessDenied() As Boolean
        Get
            Return m_AccessDenied
        End Get
    End Property
    ''' <summary>
    ''' True when the audit stopped with one of three messages that show WMI or RPC could not be
    ''' reached on the host. These failures are not written to the error log.
    ''' </summary>
    Public ReadOnly Property WMINotInstalled() As Boolean
        Get
            Return m_WMINotInstalled
        End Get
    End Property
#End Region
#Region "Events"
    Public Event StatChanged As RemoteAuditEventHandler
    ''' <summary>
    ''' Builds a fresh RemoteAuditEventArgs from the asset, section, item and progress fields and
    ''' raises StatChanged synchronously. Handlers therefore run on whatever thread executes the
    ''' audit, and a slow handler delays the next query.
    ''' </summary>
    Private Sub UpdateStatus()
        Dim RemoteAuditArgs As New RemoteAuditEventArgs(m_AssetType, m_AssetId, m_Section, m_Item, m_MaxProgress, m_Progress)
        RaiseEvent StatChanged(Me, RemoteAuditArgs)
    End Sub
#End Region
#Region "Constructor"
    ''' <summary>
    ''' Only stores the arguments and sets the initial status fields; no connection is made until
    ''' DoWMIAudit runs. DocToLoad is passed ByRef, but only the reference is kept, so the audit
    ''' writes straight into the caller's document.
    ''' </summary>
    Public Sub New(ByVal ac As AuditComplete, ByRef DocToLoad As XmlDocument, ByVal SystemName As String, ByVal UserName As String, ByVal Password As String)

        Trace.WriteLine("RemoteAudit.New")

        m_CallBackMethod = ac
        m_XmlDoc = DocToLoad
        m_SystemName = SystemName
        m_UserName = UserName
        m_Password = Password
        m_AssetType = "Win32"
        m_AssetId = SystemName
        m_Section = ""
        m_Item = ""
        m_MaxProgress = 44
        m_Progress = 0
    End Sub
#End Region
#Region "NewManagementScope"
    ''' <summary>
    ''' Builds a scope for ROOT\rootNamespace but does not connect it. An empty system name, or one
    ''' equal to this machine's name, ignoring case, once leading backslashes are stripped, gives a
    ''' local path with no credentials, because WMI refuses user credentials on local connections.
    ''' Any other name gets a \\server path with impersonation and privileges enabled. User name and
    ''' password are set only when they are non-empty, so otherwise the caller's own identity is
    ''' used. co is ByRef, so the caller receives the options object that was built.
    ''' </summary>
    Public Function NewManagementScope(ByRef rootNamespace As String, ByRef co As ConnectionOptions) As ManagementScope
        Dim ms As ManagementScope

        If m_SystemName.Length > 0 Then

            Trace.WriteLine("RemoteAudit.ManagementScopeConnect User Name '" & m_UserName & "'")
            ' Connect to remote machine 
            If String.Equals(m_SystemName.TrimStart(New Char() {"\"c}), System.Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then
                Trace.WriteLine("RemoteAudit.ManagementScopeConnect Local System")
                ms = New ManagementScope("\ROOT\" & rootNamespace)
            Else
                ' A new options object is always created here, so whatever the caller passed in co
                ' is replaced, not reused.
                co = New ConnectionOptions()
                co.Impersonation = ImpersonationLevel.Impersonate
                co.EnablePrivileges = True
                If m_UserName.Length > 0 Then
                    co.Username = m_UserName
                End If
                If m_Password.Length > 0 Then
                    co.Password = m_Password
                End If
                ' Example: system "SRV1" with namespace "CIMV2" gives the path
                ' "\\SRV1\ROOT\CIMV2".
                ms = New ManagementScope("\\" & m_SystemName & "\ROOT\" & rootNamespace, co)
            End If
        Else
            Trace.WriteLine("RemoteAudit.ManagementScopeConnect Using local system name")
            ms = New ManagementScope("\ROOT\" & rootNamespace)
        End If

        Return ms
    End Function
#End Region
#Region "DoWMIAudit"
    ''' <summary>
    ''' Runs the whole audit synchronously on the calling thread and ends by invoking the callback.
    ''' Each query helper catches its own failures and returns False, so a missing class or property
    ''' only loses that section. Only exceptions that escape the helpers, such as a failed Connect,
    ''' reach the outer handlers, which set Result and the status flags. The order matters: WMI's
    ''' Name must be read before the registry steps, and the network clean-up must run after the
    ''' network rows exist and while the CIMV2 scope is still held.
    ''' </summary>
    Public Sub DoWMIAudit()
        Dim co As ConnectionOptions = Nothing
        Dim ms As ManagementScope = Nothing
        Dim HardwareNode As XmlNode
        Dim SoftwareNode As XmlNode
        Dim SecurityNode As XmlNode

        ' Cleared so that values from an earlier call on this instance do not carry over into this
        ' run's outcome.
        Result = ""
        m_AccessDenied = False
        m_WMINotInstalled = False
        Trace.WriteLine("")
        Trace.WriteLine("RemoteAudit.DoWMIAudit " & m_SystemName & "(" & m_UserName & ")")
        Trace.WriteLine("")
        m_Section = "Connect"
        UpdateStatus()

        Try
            ms = Me.NewManagementScope("CIMV2", co)
            ' Connecting up front makes an unreachable host or refused credentials fail here,
            ' before any XML is written, so the failure lands in the outer handlers below.
            ms.Connect()

            HardwareNode = Nothing
            SecurityNode = Nothing
            SoftwareNode = Nothing

            m_Section = "Hardware"
            UpdateStatus()

            ' CreateXMLHeader hands back the three section nodes through its ByRef parameters. If
            ' it fails, it has already put its exception message in Result, and Exit Try still
            ' runs the Finally block and then the callback.
            If Not CreateXMLHeader(HardwareNode, SoftwareNode, SecurityNode) Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Failed to create XML Header")
                Exit Try
            End If
            ' The Admin element with id "SYS1" is the first child of HardwareAudit. It carries the
            ' asset identity fields for this document.
            Dim AdminNode As XmlNode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Admin", "")
            Dim ANattr As XmlNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
            ANattr.InnerText = "SYS1"
            AdminNode.Attributes.Append(ANattr)
            HardwareNode.AppendChild(AdminNode)

            ' Get Domain and Machine Name from ComputerSystem WMI provider
            Dim Domain As String = Me.GetWMIEntry(ms, "Domain", "Win32_ComputerSystem")
            ' Both values come from the first Win32_ComputerSystem instance. GetWMIEntry returns
            ' an empty string when the query fails, which leaves m_SystemName unchanged.
            Dim Name As String = Me.GetWMIEntry(ms, "Name", "Win32_ComputerSystem")
            If Name.Length > 0 Then
                ' If Name is available it should be better than the computer name at the top
                ' of the XML document, so use it...
                m_SystemName = Name
            End If
            Dim adm As XmlNode = m_XmlDoc.CreateNode(XmlNodeType.Element, "AssetID", "")

            ' If we have a domain then make asset Id the
            ' form domain/system name
            If Domain.Length > 0 Then
                ' Example: domain "CORP" and system name "\\PC1" give "CORP\PC1". Without a
                ' domain, the same name gives "PC1", because every backslash is removed from the
                ' system name.
                adm.InnerText = Domain & "\" & m_SystemName.Replace("\", "")
            Else
                adm.InnerText = m_SystemName.Replace("\", "")
            End If
            ' Later status events carry this domain-qualified id instead of the name given to the
            ' constructor.
            m_AssetId = adm.InnerText
            AdminNode.AppendChild(adm)

            adm = m_XmlDoc.CreateNode(XmlNodeType.Element, "AuditDateTime", "")
            adm.InnerText = Utils.DateTimeToAgentFormat(Now)
            AdminNode.AppendChild(adm)

            adm = m_XmlDoc.CreateNode(XmlNodeType.Element, "AssetType", "")
            adm.InnerText = "Win32"
            AdminNode.AppendChild(adm)

            ' Don't bother to get sneakernet information here
            adm = m_XmlDoc.CreateNode(XmlNodeType.Element, "NetworkAudit", "")
            adm.InnerText = "1"
            AdminNode.AppendChild(adm)

            If Not MiniAudit Then
                ' The output name renames the Win32_ComputerSystemProduct element to
                ' SerialNumber_PC. Its single child keeps the name IdentifyingNumber, because the
                ' output field list is empty.
                Me.AddWMIQueryToNode(ms, "IdentifyingNumber", "SerialNumber_PC", "Win32_ComputerSystemProduct", "", HardwareNode)
            End If

            ' Every abort check follows the same pattern. Exit Try skips the remaining steps, the
            ' Finally block drops the scope, and the callback still runs with Result set to "Abort
            ' Requested". The partly filled document stays with the caller.
            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If

            ' Runs even in a MiniAudit. It writes the PC_-prefixed computer fields, with
            ' DomainRole turned into text by Win32ComputerSystem.
            Me.AddWMIComputerSystemQueryToNode(ms, HardwareNode)

            Me.AddWMIQueryToNode(ms, "Manufacturer, MaxClockSpeed, Family, SocketDesignation, Name, CurrentClockSpeed, UniqueID, Description, Version, L2CacheSize, ExtClock, CurrentVoltage, DeviceID", "", "Win32_Processor", "", HardwareNode)

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If


            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Availability, Caption, Compression, CompressionMethod, DefaultBlockSize, Description, DeviceID, Id, InstallDate, LastErrorCode, Manufacturer, MaxBlockSize, MaxMediaSize, MaxPartitionCount, MediaType, MinBlockSize, Name, NeedsCleaning, NumberOfMediaSupported, Status, StatusInfo, SystemCreationClassName, SystemName", "", "Win32_TapeDrive", "", HardwareNode)
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Availability, Caption, Description, DeviceID, Drive, Id, InstallDate, LastErrorCode, Manufacturer, MaxBlockSize, MaxMediaSize, MediaLoaded, MediaType, MinBlockSize, Name, NeedsCleaning, NumberOfMediaSupported, SCSIBus, SCSILogicalUnit, SCSIPort, SCSITargetId, Size, Status, StatusInfo, SystemName, TransferRate, VolumeName, VolumeSerialNumber", "", "Win32_CDROMDrive", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If


            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "BaudRate, BitsPerByte, Parity, Description", "", "Win32_SerialPortConfiguration", "", HardwareNode)
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "DeviceID, FileSystem, FreeSpace, Size, Description, VolumeName, VolumeSerialNumber, Compressed, DriveType", "", "Win32_LogicalDisk", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If


            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "BankLabel, Capacity, DataWidth, Description, PositionInRow, Speed, FormFactor", "", "Win32_PhysicalMemory", "", HardwareNode)
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Caption, Model, AttachedTo, CountrySelected, Default, MaxBaudRatetophone, MaxBaudRatetoSerialport, DriverDate", "", "Win32_POTSModem", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Hardwaretype, Manufacturer,Name, Status, Handedness, NumberofButtons", "", "Win32_PointingDevice", "", HardwareNode)
            End If

            If Not MiniAudit Then
                ' Uses the dedicated helper so that ConnectorType and CurrentUsage are written as
                ' text, not as raw WMI values.
                Me.AddWMISystemSlotQueryToNode(ms, HardwareNode)
            End If

            ' Domain Role will be 4 or 5 for domain or PDC, else local account
            Dim DomainRole As Integer = Me.GetWMIEntry(ms, "DomainRole", "Win32_ComputerSystem")
            ' The string from GetWMIEntry is converted implicitly to Integer. Example: a role of 1
            ' gives DomainMember False, so the local user accounts below are collected.
            Dim DomainMember As Boolean = (DomainRole = 4 Or DomainRole = 5)

            ' If we are not using minimal generation
            ' and computer is NOT a domain member
            ' then collect the local Account information
            If Not MiniAudit And Not DomainMember Then
                ' The filter keeps only accounts whose Domain equals the WMI machine name, which
                ' restricts the query to accounts defined on the machine itself.
                Me.AddWMIQueryToNode(ms, "Caption, Description, Disabled, Domain, FullName, LocalAccount, Name, PasswordChangeable, PasswordExpires, PasswordRequired, Status", "", "Win32_UserAccount", "", HardwareNode, "Domain = '" & Name & "'")
            End If

            If Not MiniAudit Then
                ' The first query returns False only when it throws, for example when the remote
                ' class lacks NetConnectionStatus. Only then is the shorter field list tried, and
                ' each attempt adds one to the progress count.
                If Not Me.AddWMIQueryToNode(ms, "MACAddress, DeviceID, ProductName, AdapterType, Caption, ConfigManagerErrorCode, Description, Index, InstallDate, Manufacturer, NetConnectionStatus, Status", "", "Win32_NetworkAdapter", "", HardwareNode) Then
                    ' On XP and 2000, the NetConnectionStatus is retired and the call above will fail
                    ' so try again without it.
                    Me.AddWMIQueryToNode(ms, "MACAddress, DeviceID, ProductName, AdapterType, Caption, ConfigManagerErrorCode, Description, Index, InstallDate, Manufacturer, Status", "", "Win32_NetworkAdapter", "", HardwareNode)
                End If
            End If

            ' The output list renames the fields in order, so MACAddress becomes MacAddr,
            ' IPAddress becomes IPAddr, and so on. Each row is written as Win32_NetInfo.
            ' Update_Win32_NetInfo later finds these rows by that element name and the MacAddr and
            ' DhcpEnabled children, so those names must stay in step.
            Me.AddWMIQueryToNode(ms, "Description, MACAddress, IPAddress, IPSubnet, DefaultIPGateway, DHCPEnabled, DHCPServer, DHCPLeaseObtained, DHCPLeaseExpires, DNSServerSearchOrder, WINSEnableLMHostsLookup, WINSPrimaryServer, WINSSecondaryServer", "Description, MacAddr, IPAddr, IPMask, Gateway, DhcpEnabled, DhcpServer, LeaseObtained, LeaseExpires, DNSServer, WinsEnabled, PrimaryWinsServer, SecondaryWinsServer", "Win32_NetworkAdapterConfiguration", "Win32_NetInfo", HardwareNode, "IPEnabled = True")

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If

            'NOTE: Under Windows 95/98/ME the Language ID fails...
            If Not Me.AddWMIQueryToNode(ms, "BuildNumber, CSDVersion, SerialNumber, BuildType, Caption, WindowsDirectory,FreePhysicalMemory, FreeVirtualMemory, FreeSpaceinPagingFiles, Description, InstallDate, LastBootUpTime, RegisteredUser,TotalVirtualMemorySize, CountryCode, OSLanguage, Version, ProductType", "", "Win32_OperatingSystem", "", HardwareNode) Then
                Me.AddWMIQueryToNode(ms, "BuildNumber, CSDVersion, SerialNumber, BuildType, Caption, WindowsDirectory,FreePhysicalMemory, FreeVirtualMemory, FreeSpaceinPagingFiles, Description, InstallDate, LastBootUpTime, RegisteredUser,TotalVirtualMemorySize, CountryCode, OSLanguage, Version", "", "Win32_OperatingSystem", "", HardwareNode)
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "MediaType, Model, Size, Status,SectorsPerTrack, TotalCylinders, TotalHeads, TotalSectors, TotalTracks, TracksPerCylinder, BytesPerSector", "", "Win32_DiskDrive", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "DriverName, Name, PortName, HorizontalResolution, VerticalResolution, Status", "", "Win32_Printer", "", HardwareNode)
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "DisplayName, PathName, Started, State, StartMode, Status", "", "Win32_Service", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Description, CurrentNumberOfColors, CurrentHorizontalResolution, CurrentVerticalResolution, AdapterRAM, CurrentBitsPerPixel, CurrentRefreshRate, DeviceID, DriverDate,InfFileName, InstalledDisplayDrivers, Status, VideoModeDescription, VideoProcessor", "", "Win32_VideoController", "", HardwareNode)
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Availability, Caption, ConfigManagerErrorCode, Description, DeviceID, Manufacturer, Name, ProductName, Status", "", "Win32_SoundDevice", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Caption, ConfigManagerErrorCode, Description, DeviceID, Manufacturer, Name", "", "Win32_PCMCIAController", "", HardwareNode)
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Caption, Description, DeviceID, Manufacturer, Name, Status", "", "Win32_USBController", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Caption, Description, Layout, Name, NumberOfFunctionKeys, Status, SystemName", "", "Win32_Keyboard", "", HardwareNode)
            End If

            ' Runs in every mode, so baseboard manufacturer and serial are present even in a
            ' MiniAudit.
            Me.AddWMIQueryToNode(ms, "Manufacturer, Name, SerialNumber, Tag, Version", "", "Win32_Baseboard", "", HardwareNode)

            If Not MiniAudit Then
                Dim ret As Boolean

                ' Try with install date
                ret = Me.AddWMIQueryToNode(ms, "Caption, Description, InstallLocation, InstallState, Name, Vendor, Version, InstallDate, InstallDate2", "", "Win32_Product", "", HardwareNode)
                If Not ret Then
                    ' Otherwise try without
                    Me.AddWMIQueryToNode(ms, "Caption, Description, InstallLocation, InstallState, Name, Vendor, Version, InstallDate", "", "Win32_Product", "", HardwareNode)
                End If
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Caption, Description, InstallDate, LinkName, Name, ServerName, ShareName, State, Status", "", "Win32_DFSTarget", "", HardwareNode)
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "ReleaseDate, Manufacturer, Version, SerialNumber, Status", "", "Win32_BIOS", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Description, PathName, InstallDate, Status", "", "Win32_SystemDriver", "", HardwareNode)
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Availability, Caption, Description, DeviceID,MonitorManufacturer, MonitorType, Name, PixelsPerXLogicalInch, PixelsPerYLogicalInch, ScreenHeight, ScreenWidth, Status, SystemName", "", "Win32_DesktopMonitor", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Name, VariableValue, Status", "", "Win32_Environment", "", HardwareNode)
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "ResourceType, Name, RemoteName, Caption, ConnectionState, ConnectionType, Description, DisplayType, InstallDate, LocalName, Persistent, ProviderName, RemotePath, UserName, Status", "", "Win32_NetworkConnection", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If

            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "AvailableVirtualMemory, Description, TotalPageFileSpace, TotalPhysicalMemory, TotalVirtualMemory", "", "Win32_LogicalMemoryConfiguration", "", HardwareNode)
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "AllocatedBaseSize, Caption, PeakUsage, CurrentUsage", "", "Win32_PageFileUsage", "", HardwareNode)
            End If

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If
            If Not MiniAudit Then
                Me.AddWMIQueryToNode(ms, "Caption, Description, Manufacturer, Name, Status", "", "Win32_FloppyDrive", "", HardwareNode)
            End If

            If Not MiniAudit Then
                ' Adds a single Win32_VistaReady row, built from the best video resolution and the
                ' DirectX version read from the registry.
                Me.WMIVistaReadyToNode(ms, HardwareNode)
            End If

            m_Section = "Software"
            UpdateStatus()

            ' Need to do the registry based stuff with a different management scope. 
            ' The one that is being 'disposed of' if it is used in ServiceProc then all
            ' hell breaks out on W2K, with crashed machines and other odd errors.
            ' However for W2K3 it.s not as much trouble (but it seems that it.s faster
            ' with a seperate management scope anyway).

            If m_Abort Then
                Trace.WriteLine("RemoteAudit.DoWMIAudit Abort requested")
                Result = "Abort Requested"
                Exit Try
            End If
            If Not MiniAudit Then
                ' Reads the Uninstall keys through WMIRegAccess on its own connection, opened with
                ' the current system name and credentials. The CIMV2 scope is not used here.
                Me.WMISoftwareToNode(SoftwareNode)
            End If

            ' Must follow the Win32_NetworkAdapterConfiguration query, because it edits those
            ' rows. It also needs ms still assigned, because it queries Win32_NetworkAdapter
            ' through it. It runs even in a MiniAudit.
            Me.Update_Win32_NetInfo(ms, HardwareNode)

            If Not MiniAudit Then
                Me.CollectRegKeys(SoftwareNode)
            End If

            m_Section = "Security"
            UpdateStatus()

            ' Release the current management scope, before using a new one
            If Not (ms Is Nothing) Then
                ms = Nothing
            End If

            If Not (co Is Nothing) Then
                co = Nothing
            End If
            Try

                ' Security Center information (Windows XP+ only) now with a different management scope
                ms = Me.NewManagementScope("SecurityCenter", co)
                ms.Connect()
                If Not MiniAudit Then
                    ' The output lists map each product class onto the same child names.
                    ' AntivirusProduct's OnAccessScanningEnabled becomes Enabled, so all three
                    ' security product kinds share one element layout.
                    Me.AddWMIQueryToNode(ms, "CompanyName, DisplayName, ProductUpToDate, VersionNumber, ProductEnabled", "Manufacturer, Name, UpToDate, Version, Enabled", "AntispywareProduct", "Win32_AntispywareProduct", SecurityNode)
                    Me.AddWMIQueryToNode(ms, "CompanyName, DisplayName, ProductUpToDate, VersionNumber, OnAccessScanningEnabled", "Manufacturer, Name, UpToDate, Version, Enabled", "AntivirusProduct", "Win32_AntivirusProduct", SecurityNode)
                    Dim ret As Boolean = Me.AddWMIQueryToNode(ms, "CompanyName, DisplayName, ProductUpToDate, VersionNumber, Enabled", "Manufacturer, Name, UpToDate, Version, Enabled", "FirewallProduct", "Win32_FirewallProduct", SecurityNode)
                    ' The retry drops ProductUpToDate for hosts whose FirewallProduct class
                    ' rejects it. In that case no UpToDate child is written.
                    If ret = False Then
                        Me.AddWMIQueryToNode(ms, "CompanyName, DisplayName, VersionNumber, Enabled", "Manufacturer, Name, Version, Enabled", "FirewallProduct", "Win32_FirewallProduct", SecurityNode)
                    End If
                End If
            Catch mex As ManagementException
                ' Only ManagementException is handled here. Other exception types still run the
                ' Finally block, including the registry security step, and then reach the outer
                ' handlers.
                Trace.WriteLine("RemoteAudit.DoWMIAudit ManagementException (Security Audit)" & mex.Message)
            Finally
                If Not (ms Is Nothing) Then
                    ms = Nothing
                End If

                If Not (co Is Nothing) Then
                    co = Nothing
                End If
                ' Security Registry Update
                Me.WMISecurityToNode(SecurityNode)
            End Try

        Catch mex As ManagementException
            Trace.WriteLine("RemoteAudit.DoWMIAudit ManagementException " & mex.Message)
            ' The WMI error text becomes Result. AccessDenied and WMINotInstalled stay False on
            ' this path.
            Result = mex.Message
        Catch uaex As UnauthorizedAccessException
            Trace.WriteLine("RemoteAudit.DoWMIAudit UnauthorizedAccessException " & uaex.Message)
            Result = uaex.Message
            ' Setting this flag lets the caller tell refused credentials apart from other failures
            ' without parsing Result.
            m_AccessDenied = True
        Catch ta As ThreadAbortException
            Trace.WriteLine("RemoteAudit.DoWMIAudit Being terminated " & ta.Message)
            ' The runtime raises a ThreadAbortException again at the end of its catch block. The
            ' Finally block still runs, but the callback below is not reached on this path.
            Result = ta.Message
        Catch ex As Exception
            Trace.WriteLine("RemoteAudit.DoWMIAudit Exception " & ex.Message)
            Result = ex.Message
            Dim Ignore As Boolean = False
            ' These three message prefixes are taken to mean that the host has no reachable WMI or
            ' RPC endpoint. They set WMINotInstalled instead of writing to the error log, and
            ' Result still keeps the full message.
            If Result.StartsWith("COM object with CLSID") Then
                Ignore = True
            ElseIf Result.StartsWith("The RPC server is unavailable") Then
                Ignore = True
            ElseIf Result.StartsWith("Class not registered") Then
                Ignore = True
            End If

            If Ignore Then
                m_WMINotInstalled = True
            Else
                Utils.LogError("RemoteAudit.DoWMIAudit", ex, False)
            End If
        Finally
            If Not (ms Is Nothing) Then
                ms = Nothing
            End If

            If Not (co Is Nothing) Then
                co = Nothing
            End If
        End Try
        Trace.WriteLine("RemoteAudit.DoWMIAudit Complete ")

        ' Reached after success, after an abort request and after every handled failure. The
        ' caller should inspect Result and the flags only from this callback onward.
        If Not m_CallBackMethod Is Nothing Then
            m_CallBackMethod()
        End If
    End Sub
#End Region
#Region "Update_Win32_NetInfo"
    ''' <summary>
    ''' Removes duplicate Win32_NetInfo rows that share a MAC address and adds an AdapterType child
    ''' to each row it keeps. For every MAC, the last row reporting DhcpEnabled "True" is kept; a
    ''' later "False" row is dropped while an earlier "False" row is replaced. Rows chosen for
    ''' removal are only collected during the scan and are removed afterwards, so the node list
    ''' being walked is not changed while it is enumerated.
    ''' </summary>
    Private Sub Update_Win32_NetInfo(ByRef ms As ManagementScope, ByRef HardwareNode As XmlNode)
        Try
            Dim xnl As XmlNodeList
            Dim xn2 As XmlNode
            Dim xn1 As XmlNode
            Dim ht As Hashtable
            Dim RemoveAL As ArrayList

            ' The XPath is relative and matches only direct children of HardwareAudit named
            ' Win32_NetInfo, so rows of every other class are left alone.
            xnl = HardwareNode.SelectNodes("Win32_NetInfo")
            RemoveAL = New ArrayList
            ht = New Hashtable
            For Each xn2 In xnl
                Trace.WriteLine("RemoteAudit.Update_Win32_NetInfo Name " & xn2.Name)
                ' Every row built by AddWMIQueryToNode has all of its requested children, possibly
                ' empty, so MacAddr and DhcpEnabled are present even when WMI returned no value.
                xn1 = xn2.SelectSingleNode("MacAddr")
                If Not xn1 Is Nothing Then
                    Dim mac As String = xn1.InnerText
                    Trace.WriteLine("RemoteAudit.Update_Win32_NetInfo Name '" & xn1.Name & "' MAC " & mac)
                    Dim addToHash As Boolean = False
                    ' Check for multiple occurences of same MAC on one LAN
                    ' because if either DHCP or Static IP addresses are used
                    ' we only want the DHCP information
                    If ht.Contains(mac) Then
                        Dim DHCPNode As XmlNode = xn2.SelectSingleNode("DhcpEnabled")
                        Dim DHCPEnabled As String = DHCPNode.InnerText
                        Trace.WriteLine("RemoteAudit.Update_Win32_NetInfo Name '" & DHCPNode.Name & "' DhcpEnabled " & DHCPEnabled)
                        ' Example: a first row with MAC M and "False" is stored. A second row with
                        ' MAC M and "True" has length 4, so the first row is queued for removal
                        ' and the second takes its place. A second row with "False" has length 5
                        ' and is queued itself.
                        If Not DHCPEnabled Is Nothing AndAlso DHCPEnabled.Length < 5 Then
                            ' 4 character enabled flag must be a "True", otherwise it
                            ' is probably a "False" so save the ht value for deletion
                            ' and store the new imformation in its place
                            RemoveAL.Add(ht(mac))
                            ht.Remove(mac)
                            addToHash = True
                        Else
                            ' First DHCP enabled is true so ignoring any other
                            ' occurrences of this MAC for this LAN
                            RemoveAL.Add(xn2)
                        End If

                    Else
                        ' First occurence of MAC for this LAN so add it to the hash
                        addToHash = True
                    End If

                    If addToHash Then
                        ' Only rows entered into the hash get an AdapterType child. A row that is
                        ' later replaced also received one, but it is removed at the end.
                        ht.Add(mac, xn2)

                        ' Now find Adapter type to make up for
                        ' the fact that I forgot to collect it the first time.
                        Dim newnode As XmlNode, mymgmtobjsearcher As ManagementObjectSearcher = Nothing
                        Try
                            ' The MAC text is placed between quotes in the WQL. The first matching
                            ' adapter whose AdapterType can be read supplies the value.
                            Dim tmpstr As String = "SELECT AdapterType FROM Win32_NetworkAdapter WHERE MACAddress = '" & mac & "'"
                            Dim dat As String = ""
                            mymgmtobjsearcher = New ManagementObjectSearcher(ms, New ObjectQuery(tmpstr))
                            For Each mobj As ManagementObject In mymgmtobjsearcher.Get()
                                Dim pd As PropertyData
                                Dim props As PropertyDataCollection = mobj.Properties

                                Try
                                    pd = props.Item("AdapterType")
                                    dat = Utils.DecodeWMIValue(pd)
                                    Exit For
                                Catch ex As Exception
                                End Try
                            Next
                            ' When no adapter matches, dat stays empty and an empty AdapterType
                            ' element is still appended, so every kept row has the child.
                            newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "AdapterType", "")
                            newnode.InnerText = dat
                            xn2.AppendChild(newnode)
                        Catch ex As Exception
                            ' Isn't a windows 2000 or above machine so just ignore
                        Finally
                            If Not (mymgmtobjsearcher Is Nothing) Then
                                mymgmtobjsearcher.Dispose()
                                mymgmtobjsearcher = Nothing
                            End If
                        End Try
                    End If
                End If
            Next

            ' Removal happens only after the scan. An exception before this point sends control to
            ' the handler below, and the queued rows then stay in the document.
            For Each xn1 In RemoveAL
                HardwareNode.RemoveChild(xn1)
            Next

        Catch ex As Exception
            Trace.WriteLine("RemoteAudit.Update_Win32_NetInfo Err " & ex.Message)
        End Try

    End Sub
#End Region
#Region "DoRegAudit"
    ''' <summary>
    ''' Registry-only inventory through RemoteReg, separate from the WMI path. It opens the remote
    ''' registry and lists the Uninstall subkeys, then writes the header and a minimal Admin node
    ''' with AssetID and AssetType only. It adds one Win32_RegisteredPackage for each subkey that
    ''' has a DisplayName. It returns True only when every subkey was read; otherwise Result
    ''' explains the failure.
    ''' </summary>
    Private Function DoRegAudit() As Boolean
        Dim res As Boolean = False
        Trace.WriteLine("RemoteAudit.DoRegAudit")
        Result = ""
        Try
            Dim OpenResult As Integer
            Dim SubKeyNames() As String
            Dim Entry As Long
            Dim SubKeyNumber As Long
            Dim SubKeyEntry As Long
            Dim SubKeyValue As String
            Dim InstallNode As XmlNode = Nothing
            Dim newnode As XmlNode
            Dim attr As XmlNode
            Dim reg As RemoteReg

            ' Create Registry Object
            reg = New RemoteReg()

            ' Create XML Document and transfer details into node
            If m_XmlDoc Is Nothing Then
                Trace.WriteLine("RemoteAudit.DoRegAudit xmlDoc is Nothing !!")
                Result = "No document to load to"
                Exit Try
            End If

            Dim ErrorInfo As String = Nothing
            ' Just check the first entry for errors...
            OpenResult = reg.OpenRemoteReg(m_SystemName)
            If OpenResult = RemoteReg.ERROR_SUCCESS Then
                ' Listing the Uninstall subkeys doubles as the access check. Nothing means
                ' failure, and ErrorInfo then carries the reason into Result.
                SubKeyNames = reg.GetSubKeyNames("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", ErrorInfo)
                If SubKeyNames Is Nothing Then
                    Result = "'" & m_SystemName & "' " & ErrorInfo
                    Exit Try
                Else
                    Result = ""
                End If
            Else
                Result = "Error (" & CStr(OpenResult) & ") opening system '" & m_SystemName & "' -> " & API.ErrorMessage(OpenResult)
                Exit Try
            End If

            SubKeyValue = Nothing
            Dim HardwareNode As XmlNode = Nothing
            Dim SoftwareNode As XmlNode = Nothing
            Dim SecurityNode As XmlNode = Nothing
            ' The header is created only after both registry checks pass, so a refused host leaves
            ' the caller's document untouched.
            If Not CreateXMLHeader(HardwareNode, SoftwareNode, SecurityNode) Then
                Trace.WriteLine("RemoteAudit.DoRegAudit Failed to create XML Header")
                Exit Try
            End If
            Dim AdminNode As XmlNode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Admin", "")
            Dim ANattr As XmlNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
            ANattr.InnerText = "SYS1"
            AdminNode.Attributes.Append(ANattr)
            HardwareNode.AppendChild(AdminNode)

            ' Need to put systemname in NodeAsset
            attr = m_XmlDoc.CreateNode(XmlNodeType.Element, "AssetID", "")
            attr.InnerText = m_SystemName
            AdminNode.AppendChild(attr)
            attr = m_XmlDoc.CreateNode(XmlNodeType.Element, "AssetType", "")
            attr.InnerText = "Win32"
            AdminNode.AppendChild(attr)

            SubKeyEntry = 1
            For SubKeyNumber = 0 To SubKeyNames.GetUpperBound(0)
                Dim subKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall" & "\" & SubKeyNames(SubKeyNumber)
                Entry = reg.GetKey(subKey, "DisplayName", SubKeyValue)

                ' ERROR_SUCCESS and a return of 2 both let the loop go on. Any other code stops
                ' the loop with Result set, res stays False, and the packages written so far
                ' remain in the document.
                Select Case Entry
                    Case RemoteReg.ERROR_SUCCESS ' Everything provided to check
                    Case RemoteReg.ERROR_FILE_NOT_FOUND
                    Case Else
                        Result = "Failed to get key, Error " & CStr(Entry) & " -> " & API.ErrorMessage(Entry)
                        Exit Try
                End Select

                If Not SubKeyValue Is Nothing Then
                    InstallNode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Win32_RegisteredPackage", "")
                    attr = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                    ' SubKeyEntry grows only when a package is written. Example: subkeys A without
                    ' a name, then B and C, give the ids Reg1 and Reg2.
                    attr.InnerText = "Reg" & CStr(SubKeyEntry)

                    InstallNode.Attributes.Append(attr)
                    newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "RegisteredName", "")
                    newnode.InnerText = SubKeyValue
                    InstallNode.AppendChild(newnode)
                    Entry = reg.GetKey(subKey, "SystemComponent", SubKeyValue)
                    ' In Visual Basic, comparing a string with Nothing using = is also true for an
                    ' empty string. An absent or empty SystemComponent therefore counts as an
                    ' ordinary package and gets Version and Creator; a system component keeps only
                    ' its name.
                    If SubKeyValue = Nothing Then ' Not a system component so collect version and creator
                        Entry = reg.GetKey(subKey, "DisplayVersion", SubKeyValue)
                        If SubKeyValue <> Nothing Then
                            newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Version", "")
                            newnode.InnerText = SubKeyValue
                            InstallNode.AppendChild(newnode)
                        End If
                        Entry = reg.GetKey(subKey, "Publisher", SubKeyValue)

                        If SubKeyValue <> Nothing Then
                            newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Creator", "")
                            newnode.InnerText = SubKeyValue
                            InstallNode.AppendChild(newnode)
                        End If
                    End If
                    SoftwareNode.AppendChild(InstallNode)
                    SubKeyEntry = SubKeyEntry + 1
                End If
            Next
            reg.CloseRemoteReg()
            res = True
        Catch ex As Exception
            Utils.LogError("RemoteAudit.DoRegAudit", ex, False)
            ' The user sees only this generic text. The exception details go to the error log
            ' through Utils.LogError.
            Result = "Error see Logfile for details"
        End Try
        Trace.WriteLine("RemoteAudit.DoRegAudit Complete " & CStr(res))
        Return res
    End Function
#End Region
#Region "CreateXMLHeader"
    Private Function CreateXMLHeader(ByRef HardwareNode As XmlNode, ByRef SoftwareNode As XmlNode, ByRef SecurityNode As XmlNode) As Boolean
        Trace.WriteLine("RemoteAudit.CreateXMLHeader")

        Dim Res As Boolean = False
        Try
            Dim newnode As XmlNode
            Dim mainNode As XmlNode

            mainNode = m_XmlDoc.CreateNode(XmlNodeType.Element, "galnoFen", "")
            m_XmlDoc.AppendChild(mainNode)
            newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Header", "")
            mainNode.AppendChild(newnode)
            Dim subnode As XmlNode

            subnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Copyright", "")
            subnode.InnerText = "galnoFen Ltd. All rights reserved"
            newnode.AppendChild(subnode)
            subnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "VersionId", "")
            subnode.InnerText = "galnoFen v7.0"
            newnode.AppendChild(subnode)
            subnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "ReleaseId", "")

            ' The release id is the product version of the running Windows Forms application, not
            ' a value from the audited host.
            subnode.InnerText = Application.ProductVersion
            newnode.AppendChild(subnode)
            subnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "AccountReference", "")
            ' Both references come from UserSettings at the moment the header is built, so
            ' changing the settings during an audit affects only later documents.
            subnode.InnerText = UserSettings.Licence
            newnode.AppendChild(subnode)
            subnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "InstallReference", "")
            subnode.InnerText = UserSettings.Reference

            newnode.AppendChild(subnode)
            newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Source", "")
            newnode.InnerText = "RemoteAudit"
            mainNode.AppendChild(newnode)
            newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Version", "")
            newnode.InnerText = "1.0.0.1"
            mainNode.AppendChild(newnode)
            ' The three section elements are children of AuditMachine in the order hardware,
            ' software, security. All later rows are appended under them.
            newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "AuditMachine", "")
            mainNode.AppendChild(newnode)
            HardwareNode = m_XmlDoc.CreateNode(XmlNodeType.Element, "HardwareAudit", "")
            newnode.AppendChild(HardwareNode)
            SoftwareNode = m_XmlDoc.CreateNode(XmlNodeType.Element, "SoftwareAudit", "")
            newnode.AppendChild(SoftwareNode)
            SecurityNode = m_XmlDoc.CreateNode(XmlNodeType.Element, "SecurityAudit", "")
            newnode.AppendChild(SecurityNode)

            Res = True
        Catch ex As Exception
            Me.Result = ex.Message
            Utils.LogError("RemoteAudit.CreateXMLHeader", ex, False)
        End Try
        Trace.WriteLine("RemoteAudit.CreateXMLHeader Complete " & CStr(Res))
        Return Res
    End Function
#End Region
#Region "AddWMISystemSlotQueryToNode"
    ''' <summary>
    ''' Follows the same pattern as AddWMIQueryToNode, but with a fixed field list for
    ''' Win32_SystemSlot. ConnectorType and CurrentUsage are passed through Win32SystemSlot to
    ''' become text. It returns True when the query ran, even with no slots, and False when any
    ''' exception escaped the loop.
    ''' </summary>
    Private Function AddWMISystemSlotQueryToNode(ByRef ms As ManagementScope, ByRef DocNode As XmlNode) As Boolean

        Const Fields As String = "Caption, SlotDesignation, ConnectorType, CurrentUsage"
        Const cWMIItem As String = "Win32_SystemSlot"

        Dim Res As Boolean = False
        Dim mobj As ManagementObject = Nothing
        Dim mq As ManagementObjectSearcher = Nothing
        Dim i As Integer
        Dim instance As Integer = 0
        Dim vo As New Win32SystemSlot
        Trace.WriteLine("RemoteAudit.AddWMISystemSlotQueryToNode '" & cWMIItem & "','" & Fields & "'")
        m_Item = cWMIItem
        m_Progress = m_Progress + 1
        UpdateStatus()
        Try
            Dim sql As String = "SELECT " & Fields & " FROM " & cWMIItem
            Dim oq As New ObjectQuery(sql)

            mq = New ManagementObjectSearcher(ms, oq)
            Dim afld() As String
            afld = Fields.Split(New Char() {","c})
            Dim alst() As String
            ' The field names and output names come from the same list. Each piece is trimmed
            ' before use, because splitting "Caption, SlotDesignation" leaves a leading space on "
            ' SlotDesignation".
            alst = Fields.Split(New Char() {","c})
            Dim tname As String = cWMIItem
            For Each mobj In mq.Get()
                Dim newnode As XmlNode
                Dim newAttrNode As XmlNode
                Dim props As PropertyDataCollection

                props = mobj.Properties
                newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, tname, "")
                newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                newAttrNode.InnerText = "id" & CStr(instance)
                newnode.Attributes.Append(newAttrNode)

                For i = 0 To afld.GetUpperBound(0)
                    newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Element, alst(i).Trim, "")
                    Dim DecodedValue As String = ""
                    Try
                        Dim pd As PropertyData
                        pd = props.Item(afld(i).Trim)
                        ' The choice is made on the trimmed output name. A decoding or lookup
                        ' failure is swallowed, so the element is still appended, but empty.
                        Select Case alst(i).Trim
                            Case "ConnectorType"
                                DecodedValue = vo.ConnectorTypeString(Utils.DecodeWMIValue(pd))
                            Case "CurrentUsage"
                                DecodedValue = vo.CurrentUsageString(Utils.DecodeWMIValue(pd))
                            Case Else
                                DecodedValue = Utils.DecodeWMIValue(pd)
                        End Select
                        newAttrNode.InnerText = DecodedValue

                    Catch ex As Exception
                    End Try
                    newnode.AppendChild(newAttrNode)
                Next

                DocNode.AppendChild(newnode)
                instance = instance + 1
                ' Each instance is disposed as soon as its row is written. The Finally block
                ' disposes the last one again and then the searcher.
                mobj.Dispose()
            Next
            Res = True
        Catch mex As ManagementException
            ' A ManagementException usually means the host does not offer the class. It is only
            ' traced, not logged, and the method returns False.
            Trace.WriteLine("RemoteAudit.AddWMISystemSlotQueryToNode '" & cWMIItem & "' Not supported -> " & mex.Message)
        Catch ta As ThreadAbortException
            Trace.WriteLine("RemoteAudit.AddWMISystemSlotQueryToNode '" & cWMIItem & "' " & ta.Message)
        Catch ex As Exception
            Utils.LogError("RemoteAudit.AddWMISystemSlotQueryToNode", ex, False)

        Finally
            If Not (mobj Is Nothing) Then
                mobj.Dispose()
                mobj = Nothing
            End If
            If Not (mq Is Nothing) Then
                mq.Dispose()
                mq = Nothing
            End If
        End Try

        Return Res
    End Function
#End Region
#Region "AddWMIComputerSystemQueryToNode"
    ''' <summary>
    ''' Writes Win32_ComputerSystem rows with every child renamed by a PC_ prefix. DomainRole is
    ''' turned into text by Win32ComputerSystem. Otherwise it behaves like AddWMIQueryToNode: fields
    ''' that are missing or fail to decode give empty children, and only an exception that escapes
    ''' makes it return False.
    ''' </summary>
    Private Function AddWMIComputerSystemQueryToNode(ByRef ms As ManagementScope, ByRef DocNode As XmlNode) As Boolean
        Dim Res As Boolean = False
        Dim vo As New Win32ComputerSystem
        Const Fields As String = "Description, Manufacturer, Model, Domain, DomainRole, Name, TotalPhysicalMemory, UserName, NumberOfProcessors, PrimaryOwnerName"
        Const AFields As String = "PC_Description, PC_Manufacturer, PC_Model, PC_Domain, PC_DomainRole, PC_Name, PC_TotalPhysicalMemory, PC_UserName, PC_NumberOfProcessors, PC_PrimaryOwnerName"
        Const cWMIItem As String = "Win32_ComputerSystem"

        Dim mobj As ManagementObject = Nothing
        Dim mq As ManagementObjectSearcher = Nothing
        Dim i As Integer
        Trace.WriteLine("RemoteAudit.AddWMIComputerSystemQueryToNode '" & cWMIItem & "','" & Fields & "'")
        m_Item = cWMIItem
        m_Progress = m_Progress + 1
        UpdateStatus()
        Try
            Dim sql As String = "SELECT " & Fields & " FROM " & cWMIItem
            Dim oq As New ObjectQuery(sql)

            mq = New ManagementObjectSearcher(ms, oq)
            Dim afld() As String
            afld = Fields.Split(New Char() {","c})
            Dim alst() As String
            ' The two lists are matched by position. Example: index 4 reads DomainRole from WMI
            ' and writes it as PC_DomainRole, so both constants must keep the same count and
            ' order.
            alst = AFields.Split(New Char() {","c})
            Dim tname As String = cWMIItem
            For Each mobj In mq.Get()
                Dim newnode As XmlNode
                Dim newAttrNode As XmlNode
                Dim props As PropertyDataCollection

                props = mobj.Properties
                newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, tname, "")
                newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                newAttrNode.InnerText = "id" & CStr(i)
                newnode.Attributes.Append(newAttrNode)

                For i = 0 To afld.GetUpperBound(0)
                    newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Element, alst(i).Trim, "")
                    Dim DecodedValue As String = ""
                    Try
                        Dim pd As PropertyData
                        pd = props.Item(afld(i).Trim)
                        ' The decoder is chosen by the output name, so renaming PC_DomainRole in
                        ' AFields would silently write the raw role value.
                        Select Case alst(i).Trim
                            Case "PC_DomainRole"
                                DecodedValue = vo.DomainRoleTypeString(Utils.DecodeWMIValue(pd))
                            Case Else
                                DecodedValue = Utils.DecodeWMIValue(pd)
                        End Select
                        newAttrNode.InnerText = DecodedValue

                    Catch ex As Exception
                    End Try
                    newnode.AppendChild(newAttrNode)
                Next

                DocNode.AppendChild(newnode)
                mobj.Dispose()
            Next
            Res = True
        Catch mex As ManagementException
            Trace.WriteLine("RemoteAudit.AddWMIComputerSystemQueryToNode '" & cWMIItem & "' Not supported -> " & mex.Message)
        Catch ta As ThreadAbortException
            Trace.WriteLine("RemoteAudit.AddWMIComputerSystemQueryToNode '" & cWMIItem & "' " & ta.Message)
        Catch ex As Exception
            Utils.LogError("RemoteAudit.AddWMIComputerSystemQueryToNode", ex, False)

        Finally
            If Not (mobj Is Nothing) Then
                mobj.Dispose()
                mobj = Nothing
            End If
            If Not (mq Is Nothing) Then
                mq.Dispose()
                mq = Nothing
            End If
        End Try
        Return Res
    End Function
#End Region
#Region "AddWMIQueryToNode"
    ''' <summary>
    ''' The general query helper. It selects FieldList from WMIClass, optionally filtered by
    ''' WMIWhere, and appends one element per instance to DocNode. Each instance gets one child per
    ''' field, named from OutputList by position, or from FieldList when OutputList is empty. It
    ''' returns True whenever the query completes, including with zero rows, and False when an
    ''' exception escapes. DoWMIAudit relies on this to decide when to retry with a shorter field
    ''' list.
    ''' </summary>
    Private Function AddWMIQueryToNode(ByRef ms As ManagementScope, ByRef FieldList As String, ByRef OutputList As String, ByRef WMIClass As String, ByRef OutputName As String, ByRef DocNode As XmlNode, Optional ByVal WMIWhere As String = Nothing) As Boolean

        Dim Res As Boolean = False
        Trace.WriteLine("RemoteAudit.AddWMIQueryToNode '" & WMIClass & "','" & FieldList & "'")
        m_Item = WMIClass
        m_Progress = m_Progress + 1
        UpdateStatus()
        Dim mq As ManagementObjectSearcher = Nothing
        Dim mobj As ManagementObject = Nothing
        Try
            Dim sql As String = "SELECT " & FieldList & " FROM " & WMIClass
            If Not WMIWhere Is Nothing Then
                ' WMIWhere is appended verbatim. Example: "IPEnabled = True" gives "SELECT
                ' Description, ... FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True".
                sql = sql & " WHERE " & WMIWhere
            End If
            Dim oq As New ObjectQuery(sql)
            mq = New ManagementObjectSearcher(ms, oq)

            Dim afld() As String
            afld = FieldList.Split(New Char() {","c})
            Dim alst() As String
            ' OutputList must have at least as many names as FieldList. If it has fewer, indexing
            ' alst throws outside the per-field Try, the general handler logs it, and the method
            ' returns False.
            If OutputList.Length > 0 Then
                ' Use output name list if available
                alst = OutputList.Split(New Char() {","c})
            Else
                ' Otherwise use output name list same as input list
                alst = FieldList.Split(New Char() {","c})
            End If
            Dim i As Integer, tname As String, instance As Integer = 0

            ' An empty OutputName keeps the WMI class name as the element name. A non-empty one,
            ' such as Win32_NetInfo, renames every row.
            If OutputName.Length > 0 Then
                ' Use output name if available
                tname = OutputName
            Else
                ' Otherwise use Win32 class name 
                tname = WMIClass
            End If

            ' A row is appended for every returned instance, and every requested field gets a
            ' child. A missing property or a failed decode is swallowed, so that child is simply
            ' left empty.
            For Each mobj In mq.Get()
                Dim newnode As XmlNode
                Dim newAttrNode As XmlNode
                Dim props As PropertyDataCollection

                props = mobj.Properties
                newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, tname, "")
                newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                newAttrNode.InnerText = "id" & CStr(instance)
                newnode.Attributes.Append(newAttrNode)

                For i = 0 To afld.GetUpperBound(0)
                    newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Element, alst(i).Trim, "")
                    Dim DecodedValue As String = ""
                    Try
                        Dim pd As PropertyData
                        pd = props.Item(afld(i).Trim)
                        DecodedValue = Utils.DecodeWMIValue(pd)
                        newAttrNode.InnerText = DecodedValue
                    Catch ex As Exception
                    End Try
                    newnode.AppendChild(newAttrNode)
                Next

                DocNode.AppendChild(newnode)
                instance = instance + 1
                mobj.Dispose()
            Next
            ' Reached only when the enumeration finished. Zero instances still return True, so
            ' callers cannot use the result to detect an empty class.
            Res = True
        Catch mex As ManagementException
            ' Invalid classes and properties show up as ManagementException. They are traced but
            ' not logged, because the fallback queries in DoWMIAudit expect them.
            Trace.WriteLine("RemoteAudit.AddWMIQueryToNode '" & WMIClass & "' Not supported -> " & mex.Message)
        Catch ta As ThreadAbortException
            Trace.WriteLine("RemoteAudit.AddWMIQueryToNode '" & WMIClass & "' " & ta.Message)
        Catch ex As Exception
            Utils.LogError("RemoteAudit.AddWMIQueryToNode", ex, False)

        Finally
            If Not (mobj Is Nothing) Then
                mobj.Dispose()
                mobj = Nothing
            End If
            If Not (mq Is Nothing) Then
                mq.Dispose()
                mq = Nothing
            End If
        End Try
        Return Res
    End Function
#End Region
#Region "WMISoftware"
    ''' <summary>
    ''' Lists the installed programs from the Uninstall keys in the native and Wow6432Node branches
    ''' of HKLM through WMIRegAccess. It skips entries flagged as system components and entries
    ''' without a DisplayName. Every package row always has RegisteredName, Version, Creator and
    ''' InstallDate children, with empty text when a value is absent.
    ''' </summary>
    Private Function WMISoftwareToNode(ByRef DocNode As XmlNode) As Boolean
        Dim RegBaseSoftware As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        Dim RegBaseSoftware64 As String = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"
        ' On 64-bit Windows, the Wow6432Node branch holds the entries of 32-bit programs, so both
        ' roots are walked in order to cover both views.
        Dim aRegBases As String() = {RegBaseSoftware, RegBaseSoftware64}
        Dim Res As Boolean = False
        Dim re As String
        Dim i As Integer

        Dim DisplayName As String
        Dim DisplayVersion As String
        Dim Publisher As String
        Dim InstalledOn As String
        Dim newnode As XmlNode
        Dim newAttrNode As XmlNode
        Dim CurrentKey As String

        Trace.WriteLine("RemoteAudit.WMISoftwareToNode")

        m_Item = "Win32_RegisteredPackage"

        m_Progress = m_Progress + 1
        UpdateStatus()

        Try

            i = 0
            DisplayName = Nothing
            DisplayVersion = Nothing
            InstalledOn = Nothing
            Publisher = Nothing

            Dim WMIRR As New WMIRegAccess
            If Not WMIRR.Open(m_SystemName, m_UserName, m_Password) Then
                Trace.WriteLine("RemoteAudit.WMISoftwareToNode Failed to open " & m_SystemName)
                Exit Try
            End If

            For Each RegBaseKey As String In aRegBases

                ' A missing root ends the method. Example: when Wow6432Node is absent, the
                ' packages from the first root are already appended and the method returns False.
                If Not WMIRR.SetHiveAndSubKey(Microsoft.Win32.RegistryHive.LocalMachine, RegBaseKey) Then
                    Trace.WriteLine("RemoteAudit.WMISoftwareToNode Failed to find SubKey")
                    Exit Try
                End If

                Dim SortedSubKeys As ArrayList

                SortedSubKeys = New ArrayList(WMIRR.SubKeyKeys)
                ' The subkey names are copied and sorted, so packages appear in a stable order by
                ' key name, not in registry enumeration order.
                SortedSubKeys.Sort()

                For Each CurrentKey In SortedSubKeys

                    ' The four values are reset for every key. This stops values from the previous
                    ' package from appearing on a key that lacks them.
                    DisplayName = Nothing
                    DisplayVersion = Nothing
                    Publisher = Nothing
                    InstalledOn = Nothing
                    If WMIRR.SetHiveAndSubKey(Microsoft.Win32.RegistryHive.LocalMachine, RegBaseKey & "\" & CurrentKey) Then
                        Try
                            re = WMIRR.GetSubKeyValue("SystemComponent")
                            ' WMIRegAccess returns DWORD values as hex text, so only an absent
                            ' flag or "0x00000000" lets the entry through. Any non-zero flag marks
                            ' a system component and skips it.
                            If re Is Nothing Or re = "0x00000000" Then
                                re = WMIRR.GetSubKeyValue("DisplayName")
                                If Not re Is Nothing Then
                                    DisplayName = re
                                    re = WMIRR.GetSubKeyValue("DisplayVersion")
                                    If Not re Is Nothing Then
                                        DisplayVersion = re
                                    End If
                                    re = WMIRR.GetSubKeyValue("Publisher")
                                    If Not re Is Nothing Then
                                        Publisher = re
                                    End If
                                    re = WMIRR.GetSubKeyValue("InstallDate")
                                    If Not re Is Nothing Then
                                        InstalledOn = re
                                    End If
                                End If
                            End If
                        Catch mex As Exception
                            Trace.WriteLine("RemoteAudit.WMISoftwareToNodeErr for sk -> " & mex.Message)
                        End Try
                    End If

                    If Not (DisplayName Is Nothing) Then
                        Trace.WriteLine(" '" & DisplayName & "','" & DisplayVersion & "','" & Publisher & "'")
                        newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Win32_RegisteredPackage", "")
                        newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                        ' i continues across both roots, so ids stay unique within SoftwareAudit.
                        ' Example: three native packages give id0 to id2, and the first
                        ' Wow6432Node package gets id3.
                        newAttrNode.InnerText = "id" & CStr(i)
                        newnode.Attributes.Append(newAttrNode)
                        newAttrNode = m_XmlDoc.CreateElement("RegisteredName")
                        ' Registry text may contain characters that MyEncode removes or blanks, so
                        ' the stored names can differ slightly from the registry values.
                        newAttrNode.InnerText = MyEncode(DisplayName)
                        newnode.AppendChild(newAttrNode)
                        newAttrNode = m_XmlDoc.CreateElement("Version")

                        If Not (DisplayVersion Is Nothing) Then
                            newAttrNode.InnerText = MyEncode(DisplayVersion)
                        End If
                        newnode.AppendChild(newAttrNode)
                        newAttrNode = m_XmlDoc.CreateElement("Creator")
                        If Not (Publisher Is Nothing) Then
                            newAttrNode.InnerText = MyEncode(Publisher)
                        End If
                        newnode.AppendChild(newAttrNode)

                        newAttrNode = m_XmlDoc.CreateElement("InstallDate")
                        If Not (InstalledOn Is Nothing) Then
                            newAttrNode.InnerText = MyEncode(InstalledOn)
                        End If
                        newnode.AppendChild(newAttrNode)
                        i = i + 1
                        DocNode.AppendChild(newnode)
                    End If
                Next
            Next

            Res = True
        Catch mex As ManagementException
            Trace.WriteLine("RemoteAudit.WMISoftwareToNode Err " & mex.Message)
        Catch ex As Exception
            Utils.LogError("RemoteAudit.WMISoftwareToNode", ex, False)
        End Try

        Return Res
    End Function
#End Region
#Region "WMISecurity"
    ''' <summary>
    ''' Writes at most two rows into SecurityAudit from the registry through WMIRegAccess: the
    ''' Automatic Updates option and whether the standard-profile firewall is enabled. It does not
    ''' depend on the SecurityCenter namespace, so it also works when that namespace is missing.
    ''' </summary>
    Private Function WMISecurityToNode(ByRef DocNode As XmlNode) As Boolean

        Dim Res As Boolean = False
        Trace.WriteLine("RemoteAudit.WMISecurityToNode")
        Dim AUSubKey As String
        Dim FirewallSubKey As String
        Dim Enabled As String
        Dim RegBaseSecurity As String

        Try
            Dim WMIRR As New WMIRegAccess

            RegBaseSecurity = "SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate\Auto Update"
            m_Item = "Win32_WindowsAutoUpdate"
            m_Progress = m_Progress + 1
            UpdateStatus()

            If Not WMIRR.Open(m_SystemName, m_UserName, m_Password) Then
                Trace.WriteLine("RemoteAudit.WMISecurityToNode Failed to open " & m_SystemName)
                Exit Try
            End If

            ' If the Auto Update key is missing, the method ends here, so the firewall check below
            ' is skipped as well.
            If Not WMIRR.SetHiveAndSubKey(Microsoft.Win32.RegistryHive.LocalMachine, RegBaseSecurity) Then
                Trace.WriteLine("RemoteAudit.WMISecurityToNode Failed to find SubKey")
                Exit Try
            End If

            AUSubKey = WMIRR.GetSubKeyValue("AUOptions")
            If Not AUSubKey Is Nothing Then
                Dim newnode As XmlNode
                Dim newAttrNode As XmlNode

                newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Win32_WindowsAutoUpdate", "")
                newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                newAttrNode.InnerText = "id0"
                newnode.Attributes.Append(newAttrNode)

                newAttrNode = m_XmlDoc.CreateElement("Options")
                ' Only DWORD values 1 to 4, in hex text form, are given labels. Any other value
                ' leaves Options empty, but the row is still written.
                Select Case AUSubKey
                    Case "0x00000004"
                        newAttrNode.InnerText = "Automatic (Recommended)"
                    Case "0x00000003"
                        newAttrNode.InnerText = "Download Updates Only"
                    Case "0x00000002"
                        newAttrNode.InnerText = "Notify Me"
                    Case "0x00000001"
                        newAttrNode.InnerText = "Off"
                End Select
                newnode.AppendChild(newAttrNode)
                DocNode.AppendChild(newnode)
            End If

            FirewallSubKey = "SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile"

            ' The firewall state is read only from the standard profile key. A missing key ends
            ' the method with False after the auto-update row has been written.
            If Not WMIRR.SetHiveAndSubKey(Microsoft.Win32.RegistryHive.LocalMachine, FirewallSubKey) Then
                Trace.WriteLine("RemoteAudit.WMISecurityToNode Failed to find SubKey")
                Exit Try
            End If

            Enabled = WMIRR.GetSubKeyValue("EnableFirewall")
            If Not Enabled Is Nothing Then
                Dim newnode As XmlNode
                Dim newAttrNode As XmlNode

                newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Win32_WindowsFirewall", "")
                newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                newAttrNode.InnerText = "id0"
                newnode.Attributes.Append(newAttrNode)

                newAttrNode = m_XmlDoc.CreateElement("Enabled")
                ' Only exactly "0x00000001" counts as enabled. Any other value that is present is
                ' written as "False", and an absent value writes no row.
                If Enabled = "0x00000001" Then
                    newAttrNode.InnerText = MyEncode("True")
                Else
                    newAttrNode.InnerText = MyEncode("False")
                End If

                newnode.AppendChild(newAttrNode)
                DocNode.AppendChild(newnode)
            End If

            Res = True
        Catch mex As ManagementException
            Trace.WriteLine("RemoteAudit.WMISecurityToNode Err " & mex.Message)
        Catch ex As Exception
            Utils.LogError("RemoteAudit.WMISecurityToNode", ex, False)
        End Try

        Return Res
    End Function
#End Region
#Region "WMIVistaReadyToNode"
    ''' <summary>
    ''' Builds one Win32_VistaReady row from two sources. The first is the best mode in
    ''' CIM_VideoControllerResolution: most colours first, then higher horizontal and then vertical
    ''' resolution. The second is the DirectX version from HKLM\SOFTWARE\Microsoft\DirectX. Each
    ''' source has its own Try, so one can fail without losing the other. The method always returns
    ''' True.
    ''' </summary>
    Private Function WMIVistaReadyToNode(ByRef ms As ManagementScope, ByRef DocNode As XmlNode) As Boolean

        Dim Res As Boolean = False
        Dim DirectXVersion As String
        Dim AllOk As Boolean
        Dim MaxBitsPerPixel As Double
        Dim HorizontalResolution As String
        Dim VerticalResolution As String
        Dim NumberOfColors As Double
        Dim mq As ManagementObjectSearcher
        Dim mobj As ManagementObject
        Dim ss As String

        Trace.WriteLine("RemoteAudit.WMIVistaReadyToNode")


        mq = Nothing
        mobj = Nothing
        ' -1 means that no resolution row has been read yet. Any row, even one with 0 colours,
        ' exceeds it, and the MaxBitsPerPixel element is written only after a row has replaced it.
        MaxBitsPerPixel = -1
        HorizontalResolution = Nothing
        VerticalResolution = Nothing
        DirectXVersion = Nothing
        AllOk = False
        Dim props As PropertyDataCollection

        Try
            Dim strsql As String = "SELECT HorizontalResolution, VerticalResolution, NumberOfColors FROM CIM_VideoControllerResolution"

            Dim oq As New ObjectQuery(strsql)
            mq = New ManagementObjectSearcher(ms, oq)

            Dim MaxH As Integer = 0
            Dim MaxV As Integer = 0

            For Each mobj In mq.Get()
                Dim pd As PropertyData
                props = mobj.Properties
                pd = props("NumberOfColors")
                NumberOfColors = Utils.DecodeWMIValue(pd)
                ' Example: rows of 1024x768 with 65536 colours and 1280x1024 with 2^32 colours.
                ' The second row has more colours, so it sets the maximum and the 1280 x 1024
                ' resolution.
                If NumberOfColors > MaxBitsPerPixel Then
                    MaxBitsPerPixel = NumberOfColors
                    pd = props("HorizontalResolution")
                    HorizontalResolution = Utils.DecodeWMIValue(pd)
                    pd = props("VerticalResolution")
                    VerticalResolution = Utils.DecodeWMIValue(pd)
                    MaxH = CInt(HorizontalResolution)
                    MaxV = CInt(VerticalResolution)
                Else
                    If NumberOfColors = MaxBitsPerPixel Then
                        ' Compare Horizontal and Vertical for higher resolution
                        Dim HRes As Integer
                        Dim VRes As Integer

                        pd = props("HorizontalResolution")
                        HRes = Utils.DecodeWMIValue(pd)
                        pd = props("VerticalResolution")
                        VRes = Utils.DecodeWMIValue(pd)

                        ' On equal colour counts, a wider mode wins, and on equal width a taller
                        ' one wins. MaxH and MaxV track the best mode for these tie comparisons.
                        If HRes > MaxH Then
                            MaxH = HRes
                            MaxV = VRes
                            HorizontalResolution = HRes.ToString
                            VerticalResolution = VRes.ToString
                        Else
                            If HRes = MaxH Then
                                If VRes > MaxV Then
                                    MaxV = VRes
                                    HorizontalResolution = HRes.ToString
                                    VerticalResolution = VRes.ToString
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            AllOk = True
        Catch mex As ManagementException
            Trace.WriteLine("RemoteAudit.WMIVistaReadyToNode Err " & mex.Message)
        Catch ex As Exception
            If ex.StackTrace.IndexOf("") >= 0 Then
                Trace.WriteLine("")
                Trace.WriteLine("RemoteAudit.WMIVistaReadyToNode *** ERROR ***")
                Trace.WriteLine("")
                Trace.WriteLine("RemoteAudit.WMIVistaReadyToNode Error " & ex.Message)
                Trace.WriteLine("RemoteAudit.WMIVistaReadyToNode Source " & ex.Source)
                Trace.WriteLine("RemoteAudit.WMIVistaReadyToNode Stack " & ex.StackTrace)
                Trace.WriteLine("")
            Else
                Utils.LogError("RemoteAudit.WMIVistaReadyToNode", ex, False)
            End If
        End Try
        ' The progress step for Win32_VistaReady is counted only here, so the resolution query
        ' above adds nothing to m_Progress.
        Try
            m_Item = "Win32_VistaReady"
            m_Progress = m_Progress + 1
            UpdateStatus()
            Dim WMIRR As New WMIRegAccess
            If Not WMIRR.Open(m_SystemName, m_UserName, m_Password) Then
                Trace.WriteLine("RemoteAudit.WMIVistaReadyToNode Failed to open " & m_SystemName)
                Exit Try
            End If

            ' A missing DirectX key is only traced. AllOk still becomes True, so the row is
            ' written without a DirectXVersion child.
            If Not WMIRR.SetHiveAndSubKey(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Microsoft\DirectX") Then
                Trace.WriteLine("RemoteAudit.WMIVistaReadyToNode Failed to find SubKey")
            Else
                ss = Nothing
                ss = WMIRR.GetSubKeyValue("Version")
                If Not ss Is Nothing Then
                    DirectXVersion = ss
                End If
            End If
            AllOk = True
        Catch ex As Exception
            Utils.LogError("RemoteAudit.WMIVistaReadyToNode", ex, False)
        End Try

        ' The row is written when either part completed. Each child appears only if its own value
        ' was found.
        If AllOk Then
            Dim newnode As XmlNode
            Dim newAttrNode As XmlNode
            Dim instance As Integer = 0

            newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Win32_VistaReady", "")
            newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
            newAttrNode.InnerText = "id" & CStr(instance)
            newnode.Attributes.Append(newAttrNode)

            Try

                If Not (DirectXVersion Is Nothing) Then
                    newAttrNode = m_XmlDoc.CreateElement("DirectXVersion")
                    newAttrNode.InnerText = DirectXVersion
                    newnode.AppendChild(newAttrNode)
                End If
                If MaxBitsPerPixel <> -1 Then
                    newAttrNode = m_XmlDoc.CreateElement("MaxBitsPerPixel")

                    ' The colour count is mapped to bits per pixel. Example: 65536 equals 2^16 and
                    ' gives "16". Any other non-zero count that is not 2^8, 2^16 or 2^24 is
                    ' written as "32".
                    Select Case MaxBitsPerPixel
                        Case 0
                            newAttrNode.InnerText = "0"
                        Case 2 ^ 8
                            newAttrNode.InnerText = "8"
                        Case 2 ^ 16
                            newAttrNode.InnerText = "16"
                        Case 2 ^ 24
                            newAttrNode.InnerText = "24"
                        Case Else
                            newAttrNode.InnerText = "32"
                    End Select
                    newnode.AppendChild(newAttrNode)
                End If

                ' The resolution is written as "H x V", for example "1280 x 1024", and only when
                ' both parts were captured.
                If Not (HorizontalResolution Is Nothing) And Not (VerticalResolution Is Nothing) Then
                    newAttrNode = m_XmlDoc.CreateElement("MaxResolution")
                    newAttrNode.InnerText = HorizontalResolution & " x " & VerticalResolution
                    newnode.AppendChild(newAttrNode)
                End If


                DocNode.AppendChild(newnode)

            Catch ex As Exception
                Utils.LogError("RemoteAudit.WMIVistaReadyToNode", ex, False)
            End Try
        End If

        Res = True

        Return Res
    End Function

#End Region
    ''' <summary>
    ''' Collects the registry values listed in RegKeyToCollect into Win32_RegistryKeys rows under
    ''' DocNode. It uses one WMIRegAccess connection for all rows. Each row gives the hive, the
    ''' subkey, and either one value name or "*" for every value in that subkey. Missing subkeys or
    ''' values are traced or skipped, so they add nothing.
    ''' </summary>
    Private Sub CollectRegKeys(ByRef DocNode As XmlNode)

        Try
            If m_RegKeyToCollect Is Nothing Then Exit Try
            Dim newnode As XmlNode
            Dim newAttrNode As XmlNode
            Dim r As DataRow
            Dim CurrentInstance As Integer
            Dim WMIRR As WMIRegAccess
            Dim hive As Microsoft.Win32.RegistryHive
            Dim valueResult As String
            Dim arL As ArrayList
            Dim valueName As String

            WMIRR = New WMIRegAccess

            ' CurrentInstance is shared by all table rows, so ids run on across subkeys. For
            ' example, two values from the first row and one from the second give id0, id1 and
            ' id2.
            CurrentInstance = 0

            ' Open the remote connection
            If Not WMIRR.Open(m_SystemName, m_UserName, m_Password) Then

                Trace.WriteLine("RemoteAudit.CollectRegKeys Failed to open " & m_SystemName)
                Exit Try
            End If

            ' Read in values from datatable and try to collect them

            For Each r In m_RegKeyToCollect.Rows
                ' Each cell is converted with CStr. A DBNull cell throws, and the outer handler
                ' then logs it and stops processing the remaining rows.
                Dim regHive As String = CStr(r(0))
                Dim subKey As String = CStr(r(1))
                Dim valueSpec As String = CStr(r(2))

                ' Decode th ehive name here because the 
                ' Win32_RegistryKeys providor only returns the hive name
                ' For GetSubKeyValue calls. 
                Select Case regHive
                    Case "ClassesRoot" : hive = Microsoft.Win32.RegistryHive.ClassesRoot
                    Case "CurrentConfig" : hive = Microsoft.Win32.RegistryHive.CurrentConfig
                    Case "CurrentUser" : hive = Microsoft.Win32.RegistryHive.CurrentUser
                    Case "Users" : hive = Microsoft.Win32.RegistryHive.Users
                    Case Else : hive = Microsoft.Win32.RegistryHive.LocalMachine
                End Select

                ' Open the registry for that entry
                If Not WMIRR.SetHiveAndSubKey(hive, subKey) OrElse WMIRR.SubKeyValues Is Nothing Then
                    Trace.WriteLine("RemoteAudit.CollectRegKeys Failed to find SubKey '" & subKey & "'")
                Else
                    ' Get a list of valuenames
                    arL = New ArrayList(WMIRR.SubKeyValues)

                    If Not arL Is Nothing AndAlso arL.Count > 0 Then

                        ' Drag the actual registry keys depending on the datatable
                        ' request
                        If valueSpec.Trim = "*" Then
                            For Each valueName In arL
                                valueResult = WMIRR.GetSubKeyValue(valueName)
                                If Not valueResult Is Nothing Then
                                    ' Add a record here
                                    newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Win32_RegistryKeys", "")
                                    newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                                    newAttrNode.InnerText = "id" & CStr(CurrentInstance)
                                    newnode.Attributes.Append(newAttrNode)

                                    newAttrNode = m_XmlDoc.CreateElement("RegistryHive")
                                    newAttrNode.InnerText = MyEncode(regHive)
                                    newnode.AppendChild(newAttrNode)

                                    newAttrNode = m_XmlDoc.CreateElement("SubKeyName")
                                    newAttrNode.InnerText = MyEncode(subKey)
                                    newnode.AppendChild(newAttrNode)

                                    newAttrNode = m_XmlDoc.CreateElement("SubKeyValue")
                                    newAttrNode.InnerText = MyEncode(valueName)
                                    newnode.AppendChild(newAttrNode)

                                    newAttrNode = m_XmlDoc.CreateElement("Value")
                                    newAttrNode.InnerText = MyEncode(valueResult)
                                    newnode.AppendChild(newAttrNode)

                                    DocNode.AppendChild(newnode)
                                    CurrentInstance = CurrentInstance + 1
                                End If

                            Next
                        Else
                            ' ArrayList.Contains uses ordinary string equality, so the requested
                            ' name must match the registry value name exactly, including case.
                            If arL.Contains(valueSpec) Then
                                valueResult = WMIRR.GetSubKeyValue(valueSpec)

                                If Not valueResult Is Nothing Then
                                    ' Add a record here
                                    newnode = m_XmlDoc.CreateNode(XmlNodeType.Element, "Win32_RegistryKeys", "")
                                    newAttrNode = m_XmlDoc.CreateNode(XmlNodeType.Attribute, "id", "")
                                    newAttrNode.InnerText = "id" & CStr(CurrentInstance)
                                    newnode.Attributes.Append(newAttrNode)

                                    newAttrNode = m_XmlDoc.CreateElement("RegistryHive")
                                    newAttrNode.InnerText = MyEncode(regHive)
                                    newnode.AppendChild(newAttrNode)

                                    newAttrNode = m_XmlDoc.CreateElement("SubKeyName")
                                    newAttrNode.InnerText = MyEncode(subKey)
                                    newnode.AppendChild(newAttrNode)

                                    newAttrNode = m_XmlDoc.CreateElement("SubKeyValue")
                                    newAttrNode.InnerText = MyEncode(valueSpec)
                                    newnode.AppendChild(newAttrNode)

                                    newAttrNode = m_XmlDoc.CreateElement("Value")
                                    newAttrNode.InnerText = MyEncode(valueResult)
                                    newnode.AppendChild(newAttrNode)

                                    DocNode.AppendChild(newnode)
                                    CurrentInstance = CurrentInstance + 1
                                End If
                            End If
                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            Utils.LogError("RemoteAudit.CollectRegKeys", ex, False)

        End Try
    End Sub
    ''' <summary>
    ''' Returns one property of the first instance of WMIClass as a string. It returns "" when no
    ''' instance exists or the query throws; the exception is logged.
    ''' </summary>
    Private Function GetWMIEntry(ByRef ms As ManagementScope, ByRef FieldName As String, ByRef WMIClass As String) As String

        Dim Res As String
        Dim mq As ManagementObjectSearcher = Nothing
        Dim mobj As ManagementObject = Nothing
        Res = ""
        Try
            Dim oq As New ObjectQuery("SELECT " & FieldName & " FROM " & WMIClass)
            mq = New ManagementObjectSearcher(ms, oq)
            For Each mobj In mq.Get()
                Dim ret As Object
                ret = mobj.GetPropertyValue(FieldName)
                ' Only the first instance is used, which suits classes such as
                ' Win32_ComputerSystem that have a single instance.
                Res = CStr(ret)
                ' Extract the 1st instance
                Exit For
            Next
        Catch ex As Exception
            Utils.LogError("RemoteAudit.GetWMIEntry", ex, False)

        Finally
            If Not mq Is Nothing Then
                mq.Dispose()
                mq = Nothing
            End If
            If Not mobj Is Nothing Then
                mobj.Dispose()
                mobj = Nothing
            End If
        End Try

        Return Res

    End Function
    ''' <summary>
    ''' Prepares registry text for the XML rows. It turns &amp;, &lt; and &gt; into spaces and
    ''' removes every control character below 32 except tab, line feed and carriage return, which
    ''' are the only ones XML 1.0 allows. Example: "A&amp;B" gives "A B". Callers check for Nothing
    ''' before calling, because Replace cannot run on a null string.
    ''' </summary>
    Private Function MyEncode(ByVal Input As String) As String
        Input = Input.Replace("&", " ")
        Input = Input.Replace(">", " ")
        Input = Input.Replace("<", " ")
        Dim i As Integer
        For i = 0 To 31
            If (i <> 9) And (i <> 10) And (i <> 13) Then
                Input = Input.Replace(ChrW(i), "")
            End If
        Next
        Return Input
    End Function
End Class
