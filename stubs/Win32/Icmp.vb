' Stand-in for ICMP.DLL's IcmpCreateFile and IcmpSendEcho (Windows DLLs are absent here): a real
' echo through System.Net.NetworkInformation.Ping, with the reply status in Windows' IP_STATUS codes.
Imports System.Net
Imports System.Net.NetworkInformation

Namespace Win32
    Public Class Icmp
        Public Shared Function IcmpCreateFile() As IntPtr
            Return New IntPtr(1)
        End Function

        ''' <summary>The handle above holds nothing to release; as ICMP.DLL does, it answers whether the handle is one
        ''' IcmpCreateFile gives.</summary>
        Public Shared Function IcmpCloseHandle(ByVal IcmpHandle As IntPtr) As Boolean
            Return IcmpHandle = IcmpCreateFile()
        End Function

        ''' <summary>Returns the number of replies (0 or 1); Status is 0 on success, else 11010 (timed out),
        ''' 11003 (host unreachable) and so on, as IPStatus shares the IP_STATUS values; 11050 when no echo could be sent.</summary>
        Public Shared Function IcmpSendEcho(ByVal IcmpHandle As IntPtr, ByVal DestinationAddress As Integer, ByVal RequestData As String, _
            ByVal Ttl As Byte, ByRef Status As Integer, ByRef RoundTripTime As Integer, ByVal Timeout As Integer) As Integer
            Try
                Dim reply As PingReply
                Using p As New Ping()
                    reply = p.Send(New IPAddress(BitConverter.GetBytes(DestinationAddress)), Timeout, _
                    Text.Encoding.ASCII.GetBytes(RequestData), New PingOptions(Ttl, False))
                End Using
                Status = CInt(reply.Status)
                RoundTripTime = CInt(reply.RoundtripTime)
                Return If(reply.Status = IPStatus.Success, 1, 0)
            Catch ex As Exception
                Status = 11050
                Return 0
            End Try
        End Function
    End Class
End Namespace
