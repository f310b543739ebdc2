Imports System.Net
Imports AuditConsole.Utils
Imports System.Runtime.InteropServices

''' <summary>
''' Sends one ICMP echo through ICMP.DLL. The host-name overload resolves DNS and hands the address
''' to the IPAddress overload. Any exception is logged through LogError and the function falls
''' through to return False.
''' </summary>
Public Class NetworkUtils

    Const cMyClass As String = "NetworkUtils."

    ''' <summary>
    ''' Echo status meaning success. It is compared with the Integer Status field of the reply.
    ''' </summary>
    Private Const ICMP_SUCCESS As Long = 0

    ''' <summary>
    ''' Sequential layout makes the fields marshal in declared order, matching the native IP option
    ''' block passed to IcmpSendEcho.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure ICMP_OPTIONS
        Public Ttl As Byte
        Public Tos As Byte
        Public Flags As Byte
        Public OptionsSize As Byte
        Public OptionsData As IntPtr
    End Structure

    ''' <summary>
    ''' The reply buffer filled by IcmpSendEcho. Data is a fixed 250-character inline string, so
    ''' Marshal.SizeOf yields a constant size to pass as ReplySize.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure ICMP_ECHO_REPLY
        Public Address As Integer
        Public Status As Integer
        Public RoundTripTime As Integer
        Public DataSize As Short
        Public Reserved As Short
        Public DataPtr As IntPtr
        Public Options As ICMP_OPTIONS
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=250)> _
        Public Data As String
    End Structure

    ''' <summary>
    ''' Returns the handle that IcmpSendEcho takes as its first argument.
    ''' </summary>
    Public Shared Function IcmpCreateFile() As IntPtr
        Return Global.Win32.Icmp.IcmpCreateFile()
    End Function

    ''' <summary>
    ''' Releases the handle that IcmpCreateFile returned.
    ''' </summary>
    Private Shared Function IcmpCloseHandle(ByVal IcmpHandle As IntPtr) As Boolean
        Return Global.Win32.Icmp.IcmpCloseHandle(IcmpHandle)
    End Function

    ''' <summary>
    ''' RequestData is marshalled with VBByRefStr, so the VB string's characters are passed by
    ''' reference. The Integer result is the number of replies written to ReplyBuffer.
    ''' </summary>
     Private Shared Function IcmpSendEcho(ByVal IcmpHandle As IntPtr, _
     ByVal DestinationAddress As Integer, _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef RequestData As String, _
     ByVal RequestSize As Integer, _
     ByRef RequestOptions As ICMP_OPTIONS, _
     ByRef ReplyBuffer As ICMP_ECHO_REPLY, _
     ByVal ReplySize As Integer, _
     ByVal Timeout As Integer) _
     As Integer
        Return Global.Win32.Icmp.IcmpSendEcho(IcmpHandle, DestinationAddress, RequestData, RequestOptions.Ttl, ReplyBuffer.Status, ReplyBuffer.RoundTripTime, Timeout)
    End Function
    ''' <summary>
    ''' Status values reported in ICMP_ECHO_REPLY.Status; EvaluatePingResponse turns each into text.
    ''' </summary>
    Private Const ICMP_STATUS_BUFFER_TO_SMALL As Integer = 11001
    Private Const ICMP_STATUS_DESTINATION_NET_UNREACH As Integer = 11002
    Private Const ICMP_STATUS_DESTINATION_HOST_UNREACH As Integer = 11003
    Private Const ICMP_STATUS_DESTINATION_PROTOCOL_UNREACH As Integer = 11004
    Private Const ICMP_STATUS_DESTINATION_PORT_UNREACH As Integer = 11005
    Private Const ICMP_STATUS_NO_RESOURCE As Integer = 11006
    Private Const ICMP_STATUS_BAD_OPTION As Integer = 11007
    Private Const ICMP_STATUS_HARDWARE_ERROR As Integer = 11008
    Private Const ICMP_STATUS_LARGE_PACKET As Integer = 11009
    Private Const ICMP_STATUS_REQUEST_TIMED_OUT As Integer = 11010
    Private Const ICMP_STATUS_BAD_REQUEST As Integer = 11011
    Private Const ICMP_STATUS_BAD_ROUTE As Integer = 11012
    Private Const ICMP_STATUS_TTL_EXPIRED_TRANSIT As Integer = 11013
    Private Const ICMP_STATUS_TTL_EXPIRED_REASSEMBLY As Integer = 11014
    Private Const ICMP_STATUS_PARAMETER As Integer = 11015
    Private Const ICMP_STATUS_SOURCE_QUENCH As Integer = 11016
    Private Const ICMP_STATUS_OPTION_TOO_BIG As Integer = 11017
    Private Const ICMP_STATUS_BAD_DESTINATION As Integer = 11018
    Private Const ICMP_STATUS_NEGOTIATING_IPSEC As Integer = 11032
    Private Const ICMP_STATUS_GENERAL_FAILURE As Integer = 11050

    ''' <summary>
    ''' Only the first IPv4 address from GetHostEntry is tried, as the echo takes four address
    ''' bytes, and it is returned through IP. A name that fails to resolve throws, is logged, and
    ''' gives False.
    ''' </summary>
    Public Function Ping(ByVal sIP As String, _
        Optional ByRef IP As IPAddress = Nothing, _
        Optional ByRef Reply As String = "", _
        Optional ByRef RoundTrip As Integer = 0) _
        As Boolean
        Try
            IP = Array.Find(Dns.GetHostEntry(sIP).AddressList, Function(a) a.AddressFamily = Sockets.AddressFamily.InterNetwork)
            Return Ping(IP, Reply, RoundTrip)
        Catch ex As Exception
            LogError(cMyClass & "Ping", ex, False)
        End Try

    End Function

    ''' <summary>
    ''' Pings with a one-character payload "x" and TTL 255. Reply receives the status text and
    ''' RoundTrip the reply's RoundTripTime. The result is True only when a reply came back with
    ''' Status 0.
    ''' </summary>
    Public Function Ping(ByVal IP As IPAddress, _
       Optional ByRef Reply As String = "", _
       Optional ByRef RoundTrip As Integer = 0) _
       As Boolean
        Try
            Dim hFile As IntPtr
            Dim iPing As ICMP_ECHO_REPLY
            Dim lDestination As Integer
            Dim bData As Boolean
            Dim ICMPOptions As ICMP_OPTIONS
            Dim lRead As Integer
            Dim sBuffer As String
            ICMPOptions = New ICMP_OPTIONS
            iPing = New ICMP_ECHO_REPLY

            '
            ' Initialize response value to false. Change if we get a successful
            '  ping. 
            bData = False

            '
            ' Obtain a file handle from the ICMP.DLL library.
            hFile = IcmpCreateFile()

            '
            ' Convert hosts address / DNS name to 4 byte integer value
            lDestination = BitConverter.ToInt32(IP.GetAddressBytes(), 0)

            ' Define the data to send to the remote host
            sBuffer = "x"
            '
            ' Send the ping
            '
            ' The "Options" parameter allows the user to send additiona TCP/IP
            '  information.
            ' The "Reply" parameter holds all the data returned from the ping
            '  operation.
            ' Define the Time To Live (TTL) value
            ICMPOptions.Ttl = 255

            ' lDestination holds the four address bytes reinterpreted as an Integer in their
            ' original order, which is the layout the native call expects. The timeout is 30 ms,
            ' and ReplySize tells the native side how large iPing is.
            lRead = IcmpSendEcho(hFile, lDestination, sBuffer, sBuffer.Length, _
                ICMPOptions, iPing, Runtime.InteropServices.Marshal.SizeOf(iPing), 30)
            IcmpCloseHandle(hFile)
            ' Status and RoundTripTime are read from iPing whatever lRead returned.
            Reply = EvaluatePingResponse(iPing.Status)
            RoundTrip = iPing.RoundTripTime
            '
            ' If a reply came back and its status is zero (ICMP_Success) then we
            '  have a successful ping. Any other return code is an error value.
            If lRead > 0 AndAlso iPing.Status = ICMP_SUCCESS Then
                bData = True
            End If

            '
            ' Clear variables to prevent memory leak.
            hFile = Nothing
            IP = Nothing
            ICMPOptions = Nothing
            iPing = Nothing

            Return bData

        Catch ex As Exception
            ' After logging, no Return runs, so the Boolean default False is the result.
            LogError(cMyClass & "Ping", ex, False)
        End Try

    End Function

    '****************************************************************************
    ' Function:	EvaluatePingResponse
    ' Abstract:	Given the numeric ping reply, return a formated string value. This
    '  is not necessary but makes it easier as debugging to know the exact
    '  code.
    ' In:		PingResponse As Long - Ping status from ICMP library
    ' Returns:	Formated string value of ping status.


    Private Function EvaluatePingResponse(ByVal PingResponse As Long) As String
        ' The Long parameter receives the widened Integer status. For example, 11010 gives
        ' "Request Timed Out", and any value not listed gives "Unknown Response".
        Select Case PingResponse
            Case ICMP_SUCCESS
                Return "Success!"
            Case ICMP_STATUS_BUFFER_TO_SMALL
                Return "Buffer Too Small"
            Case ICMP_STATUS_DESTINATION_NET_UNREACH
                Return "Destination Net Unreachable"
            Case ICMP_STATUS_DESTINATION_HOST_UNREACH
                Return "Destination Host Unreachable"
            Case ICMP_STATUS_DESTINATION_PROTOCOL_UNREACH
                Return "Destination Protocol "
            Case ICMP_STATUS_DESTINATION_PORT_UNREACH
                Return "Destination Port Unreachable"
            Case ICMP_STATUS_NO_RESOURCE
                Return "No Resources"
            Case ICMP_STATUS_BAD_OPTION
                Return "Bad Option"
            Case ICMP_STATUS_HARDWARE_ERROR
                Return "Hardware Error"
            Case ICMP_STATUS_LARGE_PACKET
                Return "Packet Too Big"
            Case ICMP_STATUS_REQUEST_TIMED_OUT
                Return "Request Timed Out"
            Case ICMP_STATUS_BAD_REQUEST
                Return "Bad Request"
            Case ICMP_STATUS_BAD_ROUTE
                Return "Bad Route"
            Case ICMP_STATUS_TTL_EXPIRED_TRANSIT
                Return "TimeToLive Expired Transit"
            Case ICMP_STATUS_TTL_EXPIRED_REASSEMBLY
                Return "TimeToLive Expired Reassembly"
            Case ICMP_STATUS_PARAMETER
                Return "Parameter Problem"
            Case ICMP_STATUS_SOURCE_QUENCH
                Return "Source Quench"
            Case ICMP_STATUS_OPTION_TOO_BIG
                Return "Option Too Big"
            Case ICMP_STATUS_BAD_DESTINATION
                Return "Bad Destination"
            Case ICMP_STATUS_NEGOTIATING_IPSEC
                Return "Negotiating IPSEC"
            Case ICMP_STATUS_GENERAL_FAILURE
                Return "General Failure"
            Case Else
                Return "Unknown Response"
        End Select
    End Function

End Class
