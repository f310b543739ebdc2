' Stand-in for mpr.dll's network browse (WNetOpenEnum, WNetEnumResource, WNetCloseEnum; Windows DLLs
' are absent here). The network it lists: one provider, this machine's workgroup (smb.conf's
' "workgroup", else WORKGROUP) and this machine in it, written into the caller's buffer as NETRESOURCE
' records (four Int32s, then local name, remote name, comment and provider as native strings).
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace Win32
    Public Class Mpr
        Private Const Provider As String = "Microsoft Windows Network"
        Private Const NO_ERROR As Integer = 0, ERROR_INVALID_HANDLE As Integer = 6, ERROR_MORE_DATA As Integer = 234, ERROR_NO_MORE_ITEMS As Integer = 259
        Private Shared ReadOnly m_Open As New Dictionary(Of IntPtr, List(Of Object()))
        Private Shared ReadOnly m_Strings As New Dictionary(Of String, IntPtr)
        Private Shared m_LastHandle As Integer

        ''' <summary>lpNetResource is Nothing for the top of the network, else the NETRESOURCE of the container to open.</summary>
        Public Shared Function WNetOpenEnum(ByVal dwScope As Integer, ByVal dwType As Integer, ByVal dwUsage As Integer, _
            ByVal lpNetResource As Object, <Out()> ByRef lphEnum As IntPtr) As Integer
            ' Scope 2 (global net), type 0 (any), display type, usage 2 (container), remote name, comment
            Dim items As New List(Of Object())
            If lpNetResource Is Nothing Then
                items.Add(New Object() {2, 0, 6, 2, Provider, Nothing})
            ElseIf lpNetResource.lpRemoteName = Provider Then
                items.Add(New Object() {2, 0, 1, 2, Workgroup(), Nothing})
            ElseIf lpNetResource.lpRemoteName = Workgroup() Then
                items.Add(New Object() {2, 0, 2, 2, "\\" & Environment.MachineName, ""})
            End If
            SyncLock m_Open
                m_LastHandle += 1
                lphEnum = New IntPtr(m_LastHandle)
                m_Open(lphEnum) = items
            End SyncLock
            Return NO_ERROR
        End Function

        Public Shared Function WNetEnumResource(ByVal hEnum As IntPtr, ByRef lpcCount As Integer, ByVal lpBuffer As IntPtr, ByRef lpBufferSize As Integer) As Integer
            Dim items As List(Of Object()) = Nothing
            SyncLock m_Open
                If Not m_Open.TryGetValue(hEnum, items) Then Return ERROR_INVALID_HANDLE
            End SyncLock
            If items.Count = 0 Then Return ERROR_NO_MORE_ITEMS
            Dim size As Integer = 16 + 4 * IntPtr.Size
            If lpBufferSize < size Then lpBufferSize = size : Return ERROR_MORE_DATA
            ' A count of -1 asks for as many records as fit.
            Dim n As Integer = Math.Min(items.Count, lpBufferSize \ size)
            If lpcCount > 0 Then n = Math.Min(n, lpcCount)
            For i As Integer = 0 To n - 1
                Dim item As Object() = items(i), offset As Integer = i * size
                For f As Integer = 0 To 3
                    Marshal.WriteInt32(lpBuffer, offset + 4 * f, CInt(item(f)))
                Next
                Marshal.WriteIntPtr(lpBuffer, offset + 16, IntPtr.Zero)
                Marshal.WriteIntPtr(lpBuffer, offset + 16 + IntPtr.Size, NativeString(item(4)))
                Marshal.WriteIntPtr(lpBuffer, offset + 16 + 2 * IntPtr.Size, NativeString(item(5)))
                Marshal.WriteIntPtr(lpBuffer, offset + 16 + 3 * IntPtr.Size, NativeString(Provider))
            Next
            items.RemoveRange(0, n)
            lpcCount = n
            Return NO_ERROR
        End Function

        Public Shared Function WNetCloseEnum(ByVal hEnum As IntPtr) As Integer
            SyncLock m_Open
                Return If(m_Open.Remove(hEnum), NO_ERROR, ERROR_INVALID_HANDLE)
            End SyncLock
        End Function

        ''' <summary>The few names this network has are kept as native strings for the life of the
        ''' process, in the form the caller's LPTStr fields read (Auto).</summary>
        Private Shared Function NativeString(ByVal s As String) As IntPtr
            If s Is Nothing Then Return IntPtr.Zero
            SyncLock m_Strings
                If Not m_Strings.ContainsKey(s) Then m_Strings(s) = Marshal.StringToHGlobalAuto(s)
                Return m_Strings(s)
            End SyncLock
        End Function

        Private Shared Function Workgroup() As String
            Try
                For Each line As String In IO.File.ReadAllLines("/etc/samba/smb.conf")
                    Dim f As String() = line.Split("="c)
                    If f.Length = 2 AndAlso f(0).Trim().ToLower() = "workgroup" Then Return f(1).Trim()
                Next
            Catch ex As IO.IOException
            Catch ex As UnauthorizedAccessException
            End Try
            Return "WORKGROUP"
        End Function
    End Class
End Namespace
