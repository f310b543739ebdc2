Option Strict On
Imports System.DirectoryServices

Public Class ServerNames
    Const cMyClass As String = "ServerNames."

    ''' <summary>
    ''' Grid of address ranges with StartAddr and EndAddr columns; it must be assigned before
    ''' BeginProcessing whenever IP scanning is switched on.
    ''' </summary>
    Private m_dtNetworkScanList As DataTable
    ''' <summary>
    ''' Receives the collected ServerNodes.ServerNames once all discovery steps have finished.
    ''' </summary>
    Private CallBackMethod As CallBack
    ''' <summary>
    ''' Name of the discovery step in progress, or the address being pinged, exposed through Status
    ''' for progress display.
    ''' </summary>
    Private m_Status As String = ""

    Public Sub New(ByVal cb As CallBack)
        Trace.WriteLine(cMyClass + "New")
        Me.CallBackMethod = cb
    End Sub

    Public Property NetworkScanList() As DataTable
        Get
            Return m_dtNetworkScanList
        End Get
        Set(ByVal Value As DataTable)
            m_dtNetworkScanList = Value
        End Set
    End Property

    ReadOnly Property Status As String
        Get
            Return m_Status
        End Get
    End Property

    ''' <summary>
    ''' Collects computer names from up to three sources in turn: NetBIOS browsing, Active Directory
    ''' and ping sweeps of address ranges. Each source is switched by its own user setting and
    ''' wrapped in its own Try, so a failure in one still lets the later ones run. All results go
    ''' into one ServerNodes.ServerNames, which drops repeated name and domain pairs, and that
    ''' collection is handed to the callback at the end.
    ''' </summary>
    Public Sub BeginProcessing()
        Dim sn As ServerNodes.ServerNames
        Dim cmds As WNet.Cmds
        Dim n As String
        Dim NetWorkNodeTmp As WNet.NetWorkNodes.Node
        Dim NetWorkNode As WNet.NetWorkNodes
        Dim d As DirectoryEntry
        Dim searcher As DirectorySearcher
        Dim result As SearchResult
        Dim strLDAP As String
        Dim strDomain As String
        Dim strComputer As String
        Dim props As PropertyCollection
        Dim EndIP As Byte()
        Dim StartIP As Byte()
        Dim nu As NetworkUtils
        Dim ip As System.Net.IPAddress
        Dim CurrentStat As Object
        Dim row As DataRow
        Dim Index As Integer
        Dim StartAddr As String
        Dim EndAddr As String

        Trace.WriteLine(cMyClass + "BeginProcessing")

        cmds = New WNet.Cmds
        ' n carries the current domain name during the NetBIOS pass and is reused as the domain of
        ' each Active Directory computer.
        n = Nothing
        sn = New ServerNodes.ServerNames

        ' NetBIOS 
        Try
            If UserSettings.Option_UseNetBIOS Then
                m_Status = "NetBIOS"
                Trace.WriteLine(cMyClass + "BeginProcessing Trying " + m_Status)

                CurrentStat = cmds.GetCurrentStat
                NetWorkNode = CType(CurrentStat, WNet.NetWorkNodes)

                ' Loop through all entries.
                For Each NetWorkNodeTmp In NetWorkNode
                    ' A failing node is traced and skipped without ending the walk through the
                    ' list.
                    Try
                        If Not NetWorkNodeTmp Is Nothing Then
                            Trace.WriteLine(cMyClass + "BeginProcessing name '" + NetWorkNodeTmp.RemoteName + "' '" + NetWorkNodeTmp.Comment + "' " + NetWorkNodeTmp.DisplayType.ToString)

                            ' Once we reach a resource type of "Computer", the next names we find are
                            ' computer names.
                            Select Case NetWorkNodeTmp.DisplayType
                                ' The browse list is flat, so a domain entry (type 1) sets n and
                                ' every following computer entry (type 2) is filed under that
                                ' domain; computers seen before any domain get Nothing, which Add
                                ' turns into "???".
                                Case 1
                                    ' Domain
                                    n = NetWorkNodeTmp.RemoteName
                                    Exit Select
                                Case 2
                                    ' Computer 
                                    sn.Add(NetWorkNodeTmp.RemoteName, n)
                                Case Else
                                    Exit Select
                            End Select
                        End If
                    Catch ex As Exception
                        Trace.WriteLine(cMyClass + "BeginProcessing Err " + ex.Message)
                    End Try
                Next NetWorkNodeTmp
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass + "BeginProcessing", ex, False)
        End Try

        ' Active Directory
        Try
            If UserSettings.Option_UseActiveDirectory Then
                m_Status = "Active Directory"
                Trace.WriteLine(cMyClass + "BeginProcessing Trying " + m_Status)
                ' Bind to the domain which is in the Option_LDAP property
                strLDAP = UserSettings.Option_LDAP
                ' With no LDAP path configured, the local machine's domain from WMI is used as the
                ' path.
                If strLDAP.Length = 0 Then
                    strLDAP = Utils.GetLocalWMIEntry("Domain", "Win32_ComputerSystem")
                    Trace.WriteLine(cMyClass + "BeginProcessing Domain '" + strLDAP + "'")
                End If

                ' Remove any leading /
                strDomain = strLDAP.Trim.TrimStart(New Char() {"/"c})
                Index = strDomain.IndexOf("/")
                If Index > 0 Then
                    strDomain = strDomain.Substring(0, Index)
                End If
                Trace.WriteLine(cMyClass + "BeginProcessing Default Domain '" + strDomain + "'")

                strLDAP = "LDAP://" + strLDAP
                Trace.WriteLine(cMyClass + "BeginProcessing Trying '" + strLDAP + "'")

                d = New DirectoryEntry(strLDAP)
                Using d

                ' If a user id and password has been provided, then use this
                strLDAP = UserSettings.Option_ADUserName
                ' Username and password are set only when configured; otherwise the DirectoryEntry
                ' binds with the credentials of the running process.
                If strLDAP.Length > 0 Then
                    Trace.WriteLine(cMyClass + "BeginProcessing ADUsername '" + strLDAP + "'")
                    d.Username = strLDAP
                End If
                If UserSettings.Option_ADPassword.Length > 0 Then
                    d.Password = UserSettings.Option_ADPassword
                End If

                '' Once we have a reference to the Active Directory, we can add a filter and get a list of computers.
                Trace.WriteLine(cMyClass + "BeginProcessing The Child AD objects are:-")
                ' The children are only traced; the search below does not depend on this loop.
                For Each dTmp As DirectoryEntry In d.Children
                    Trace.WriteLine(dTmp.Path)
                Next dTmp

                ' Create an instance of the Directory Searcher and call FindAll(),
                ' making note of the filter we're using.
                ' The filter finds all the children of our domain entry that have
                ' an objectClass of computer (i.e. all computers).
                searcher = New DirectorySearcher(d)
                Using searcher
                searcher.Filter = "(objectClass=computer)"
                Using results As SearchResultCollection = searcher.FindAll
                For Each result In results
                    Try
                        ' A name such as "CN=PC01" is lowercased and stripped of "cn=", giving
                        ' "pc01".
                        strComputer = result.GetDirectoryEntry.Name.ToString.ToLower
                        Trace.WriteLine("Name '" + strComputer + "'")
                        If strComputer.StartsWith("cn=") Then
                            strComputer = strComputer.Substring(3)
                        End If

                        Trace.WriteLine("Path '" + result.GetDirectoryEntry.Path + "'")
                        props = result.GetDirectoryEntry.Properties
                        If props Is Nothing Then
                            ' The DNS is the same as the domain
                            n = strDomain
                        Else
                            ' With dnshostname "pc01.sales.local" the host prefix is removed
                            ' below, leaving domain "sales.local"; an exception for any one
                            ' result, such as a missing property, is traced and only that computer
                            ' is skipped.
                            n = CStr(props("dnshostname").Value).ToLower
                        End If
                        Trace.WriteLine("ComputerName '" + strComputer + "' Domain '" + n + "'")
                        If n.StartsWith(strComputer + ".") Then
                            n = n.Substring(strComputer.Length + 1)
                        End If
                        sn.Add(strComputer, n)
                    Catch ex As Exception
                        Trace.WriteLine(cMyClass + "BeginProcessing Err (FindAll) " + ex.Message)
                    End Try
                Next
                End Using
                End Using
                End Using
            End If
        Catch ex As Exception
            ' Any failure in binding to or searching Active Directory is only traced, and the IP
            ' step still runs.
            Trace.WriteLine(cMyClass + "BeginProcessing Active Directory failed -> " + ex.Message)
        End Try

        ' IP Address List
        Try
            If UserSettings.Option_UseNameIPAddressList Then
                m_Status = "IP"
                Trace.WriteLine(cMyClass + "BeginProcessing Trying " + m_Status)

                'read in each row of the search range grid and ping that IP range
                For Each row In m_dtNetworkScanList.Rows
                    StartAddr = Utils.GetRowString(row, "StartAddr")
                    EndAddr = Utils.GetRowString(row, "EndAddr")
                    Trace.WriteLine(cMyClass + "BeginProcessing Start '" + StartAddr + "' End '" + EndAddr + "'")
                    StartIP = Nothing
                    EndIP = Nothing
                    Try
                        ' An address that does not parse leaves its array Nothing, and that row is
                        ' skipped without stopping the other rows.
                        StartIP = System.Net.IPAddress.Parse(StartAddr).GetAddressBytes
                        EndIP = System.Net.IPAddress.Parse(EndAddr).GetAddressBytes
                    Catch ex As Exception
                        Trace.WriteLine(cMyClass + "BeginProcessing Err " + ex.Message)
                    End Try
                    If StartIP Is Nothing OrElse EndIP Is Nothing Then
                        Trace.WriteLine(cMyClass + "BeginProcessing Bad addresses, skipping.")
                    Else
                        'Try to ping the returned addresses, if successfull add to list of computers
                        nu = New NetworkUtils
                        ' StartIP is advanced one address at a time by IncArray until it passes
                        ' EndIP; every address that answers a ping is added with "IP
                        ' Address" as its domain.
                        Do While Utils.CompareByteArray(StartIP, EndIP) = False
                            ip = System.Net.IPAddress.Parse(Utils.BytesToIPAddress(StartIP))
                            ' Status shows the current address, so a caller can follow a long
                            ' sweep.
                            m_Status = "IP " + ip.ToString
                            Trace.WriteLine(cMyClass + "BeginProcessing Ping -> " + m_Status)
                            If nu.Ping(ip, "", 0) Then
                                Trace.WriteLine(cMyClass + "BeginProcessing OK " + ip.ToString)
                                sn.Add(ip.ToString, "IP Address")
                            End If
                            IncArray(StartIP)
                        Loop
                    End If
                Next
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass + "BeginProcessing", ex, True)
        End Try

        Trace.WriteLine(cMyClass + "BeginProcessing COMPLETE")
        ' Reached after all three steps because each step catches its own exceptions; the callback
        ' gets whatever was found, possibly an empty collection.
        CallBackMethod.Invoke(sn)
    End Sub

    Private Sub IncArray(ByRef Array1() As Byte)
        Dim Indx As Integer

        Try
            If Array1 Is Nothing OrElse Array1.Length = 0 Then
                Exit Sub
            End If
            For Indx = Array1.Length - 1 To 0 Step -1
                If Array1(Indx) < 255 Then
                    Array1(Indx) += CType(1, Byte)
                    Exit Sub
                Else
                    Array1(Indx) = CType(0, Byte)
                End If
            Next
        Catch ex As Exception
            Utils.LogError(cMyClass + "IncArray", ex, False)
        End Try
    End Sub
End Class
