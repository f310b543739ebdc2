Imports System.Runtime.InteropServices
Imports System.Management
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Reads a computer's registry through the WMI StdRegProv class. Open must succeed first.
''' SetHiveAndSubKey then fills index-aligned arrays of value names and types, plus child key
''' names, for one key, and GetSubKeyValue reads one of those values by name.
''' </summary>
Public Class WMIRegAccess
    ''' <summary>
    ''' Prefixed to every trace message so output from this class can be told apart.
    ''' </summary>
    Const cMyClass As String = "WMIRegAccess."


    ''' <summary>
    ''' The numbers are the registry value type codes that EnumValues returns in its Types
    ''' array, so that array is cast straight to this enum; GetSubKeyValue reads only the SZ,
    ''' EXPAND_SZ, BINARY, DWORD and MULTI_SZ kinds.
    ''' </summary>
    Public Enum EnumTypes
        REG_SZ = 1
        REG_EXPAND_SZ = 2
        REG_BINARY = 3
        REG_DWORD = 4
        REG_DWORD_BIG_ENDIAN = 5
        REG_LINK = 6
        REG_MULTI_SZ = 7
        REG_RESOURCE_LIST = 8
        REG_FULL_RESOURCE_DESCRIPTOR = 9
        REG_RESOURCE_REQUIREMENTS_LIST = 10
        REG_QWORD = 11
    End Enum

    ''' <summary>
    ''' Stays Nothing until Open succeeds; the other methods test it and stop with a "Not open"
    ''' trace.
    ''' </summary>
    Private m_mc As ManagementClass
    Private m_ComputerName As String = ""
    Private m_Hive As RegistryHive = RegistryHive.LocalMachine
    ''' <summary>
    ''' Hive handle as sent to WMI, computed by SetHiveAndSubKey and reused by GetSubKeyValue,
    ''' so values are always read from the hive last enumerated.
    ''' </summary>
    Private m_HiveKey As Long
    Private m_SubKeyName As String = ""
    ''' <summary>
    ''' Holds value names, not value data, in the order EnumValues returned them.
    ''' </summary>
    Private m_SubKeyValues As String()
    ''' <summary>
    ''' Parallel to m_SubKeyValues: the type at index i belongs to the name at index i, and
    ''' GetSubKeyValue relies on this.
    ''' </summary>
    Private m_SubKeyTypes As EnumTypes()
    Private m_SubKeyKeys As String()

    ''' <summary>
    ''' Returns the stored array itself, so callers share it; it is Nothing until a
    ''' SetHiveAndSubKey call gets as far as EnumKey.
    ''' </summary>
    ReadOnly Property SubKeyKeys() As String()
        Get
            Return m_SubKeyKeys
        End Get
    End Property

    ''' <summary>
    ''' These are names only; pass one to GetSubKeyValue to read its data.
    ''' </summary>
    ReadOnly Property SubKeyValues() As String()
        Get
            Return m_SubKeyValues
        End Get
    End Property

    ReadOnly Property SubKeyTypes() As EnumTypes()
        Get
            Return m_SubKeyTypes
        End Get
    End Property

    ''' <summary>
    ''' Connects to the root\default namespace on SystemName, or the local computer when the
    ''' name is empty, and returns True only when the connection is made and the registry class
    ''' is bound to it.
    ''' </summary>
    Function Open(ByVal SystemName As String, ByVal UserName As String, ByVal Password As String) As Boolean
        Try
            ' Set first so every early exit and the Catch return False.
            Open = False
            m_ComputerName = If(SystemName, "").Trim

            ' Set up the CompScope
            Dim scope As New ManagementScope()
            ' Cleared before connecting so a failed Open leaves the object unopened rather
            ' than still pointing at an earlier computer.
            m_mc = Nothing

            If SystemName Is Nothing OrElse SystemName.Length = 0 Then
                ' Allows a local computer WMI scan to work.
                scope.Path.Server = Nothing
            Else
                ' construct the CompScope with the name of the target computer
                scope.Path.Server = m_ComputerName
            End If
            ' StdRegProv lives in this namespace.
            scope.Path.NamespacePath = "root\default"

            ' Credentials and impersonation are applied only when the name, minus leading
            ' backslashes, is not empty and differs, ignoring case, from this machine's name; for
            ' example "\\PC1" on PC1 is treated as local, because WMI refuses explicit credentials
            ' on local connections.
            If m_ComputerName.Length > 0 AndAlso String.Compare(m_ComputerName.TrimStart("\"c), System.Environment.MachineName, True) <> 0 Then

                scope.Options.EnablePrivileges = True
                scope.Options.Impersonation = System.Management.ImpersonationLevel.Impersonate
                ' See if we are running the remote computer with user login

                If UserName.Length > 0 Then
                    ' An empty user name or password leaves the option unset, so the current
                    ' Windows identity is used instead.
                    scope.Options.Username = UserName
                End If
                If Password.Length > 0 Then
                    scope.Options.Password = Password
                End If

            End If
            ' A failed connection normally throws here and ends in the Catch; the IsConnected
            ' test covers a connect that returns without connecting.
            scope.Connect()
            If scope.IsConnected = False Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "Open Failed to login")
                Exit Function

            End If

            ' Setup the class for registry access
            m_mc = New ManagementClass("StdRegProv")
            ' Binding the scope makes every later GetMethodParameters and InvokeMethod call
            ' run on the chosen computer.
            m_mc.Scope = scope

            Open = True
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(cMyClass & "Open Err " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs EnumValues and then EnumKey on the key and returns True only if both report 0. If
    ''' EnumValues succeeds and EnumKey fails, the name and type arrays stay filled while
    ''' SubKeyKeys is Nothing.
    ''' </summary>
    Function SetHiveAndSubKey(ByVal RegistryHive As RegistryHive, ByVal SubKeyName As String) As Boolean
        Try
            SetHiveAndSubKey = False
            ' Cleared before any check so a failed call never leaves arrays from a previous
            ' key beside the new hive and key name.
            m_SubKeyKeys = Nothing
            m_SubKeyValues = Nothing
            m_SubKeyTypes = Nothing
            If m_mc Is Nothing Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "SetHiveAndSubKey Not open")
                Exit Function
            End If

            m_Hive = RegistryHive
            m_SubKeyName = SubKeyName.Trim

            ' Get the values below the subkey
            Dim MMPin = m_mc.GetMethodParameters("EnumValues")
            ' The RegistryHive values have the top bit set, so as Int32 they are negative;
            ' formatting as hex and reparsing as Long gives the unsigned number, e.g.
            ' LocalMachine, hex 80000002, becomes 2147483650 instead of -2147483646.
            m_HiveKey = CLng("&H" & Hex(RegistryHive))
            MMPin.SetPropertyValue("hDefKey", m_HiveKey)
            MMPin.SetPropertyValue("sSubKeyName", SubKeyName)
            Dim mmPout = m_mc.InvokeMethod("EnumValues", MMPin, Nothing)
            ' A ReturnValue of 0 means success; any other value is a Win32 error code and is
            ' traced in hex.
            Dim Ret As UInt32 = CType(mmPout.Properties("ReturnValue").Value, System.UInt32)

            If Ret <> 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "SetHiveAndSubKey EnumValues " & _
                     "'" & SubKeyName & "' Err 0x" & Hex(Ret))
                Exit Function
            End If
            m_SubKeyValues = CType(mmPout.GetPropertyValue("sNames"), String())
            m_SubKeyTypes = CType(mmPout.GetPropertyValue("Types"), EnumTypes())

            ' Get the subkeys below the subkey
            MMPin = m_mc.GetMethodParameters("EnumKey")
            ' Recomputed to the same value as before EnumValues, since the hive has not
            ' changed.
            m_HiveKey = CLng("&H" & Hex(RegistryHive))
            MMPin.SetPropertyValue("hDefKey", m_HiveKey)
            MMPin.SetPropertyValue("sSubKeyName", SubKeyName)
            mmPout = m_mc.InvokeMethod("EnumKey", MMPin, Nothing)
            Ret = CType(mmPout.Properties("ReturnValue").Value, System.UInt32)

            If Ret <> 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "SetHiveAndSubKey EnumValues " & _
                     "Err 0x" & Hex(Ret))
                Exit Function
            End If
            m_SubKeyKeys = CType(mmPout.GetPropertyValue("sNames"), String())

            SetHiveAndSubKey = True
        Catch ex As Exception
            ' Any exception returns False, leaving whichever arrays were already filled.
            Utils.LogError(cMyClass & "SetHiveAndSubKey", ex, False)
        End Try
    End Function

    ''' <summary>
    ''' Finds KeyName among the names from the last SetHiveAndSubKey, calls the StdRegProv
    ''' getter matching its stored type, and formats the data as text. It returns Nothing when
    ''' the object is not open, no key was enumerated, the name is missing, the type is not
    ''' handled, or the call fails.
    ''' </summary>
    Function GetSubKeyValue(ByVal KeyName As String) As String
        Dim retStr As String = Nothing

        Try
            If m_mc Is Nothing Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue Not open")
                Exit Function
            End If
            If m_SubKeyValues Is Nothing Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue No SubKeyValues")
                Exit Function
            End If

            ' Array.IndexOf compares exactly, so KeyName must match the case that EnumValues
            ' returned.
            Dim Index As Integer = Array.IndexOf(Of String)(m_SubKeyValues, KeyName)
            If Index < 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue" & _
                  " '" & KeyName & "' not found")
                Exit Function
            End If

            ' Call registry for values.
            Select Case m_SubKeyTypes(Index)
                ' Each byte becomes two lowercase hex digits and a space, e.g. bytes 1 and 171
                ' give "01 ab ", trailing space included.
                Case EnumTypes.REG_BINARY
                    Dim MMPin = m_mc.GetMethodParameters("GetBinaryValue")
                    Dim mmPout As ManagementBaseObject
                    ' Uses the hive handle and key name saved by SetHiveAndSubKey, so the
                    ' lookup index and the key read always come from the same enumeration.
                    MMPin.SetPropertyValue("hDefKey", m_HiveKey)
                    MMPin.SetPropertyValue("sSubKeyName", m_SubKeyName)
                    MMPin.SetPropertyValue("sValueName", KeyName)
                    mmPout = m_mc.InvokeMethod("GetBinaryValue", MMPin, Nothing)
                    Dim Ret As UInt32 = CType(mmPout.Properties("ReturnValue").Value, System.UInt32)
                    If Ret = 0 Then
                        Dim bytes() As Byte = CType(mmPout.Properties("uValue").Value, Byte())
                        For Each b In bytes
                            retStr &= b.ToString("x2") & " "
                        Next
                    Else
                        System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue Err 0x" & Hex(Ret))
                    End If
                Case EnumTypes.REG_DWORD
                    Dim MMPin = m_mc.GetMethodParameters("GetDWORDValue")
                    Dim mmPout As ManagementBaseObject
                    MMPin.SetPropertyValue("hDefKey", m_HiveKey)
                    MMPin.SetPropertyValue("sSubKeyName", m_SubKeyName)
                    MMPin.SetPropertyValue("sValueName", KeyName)
                    mmPout = m_mc.InvokeMethod("GetDWORDValue", MMPin, Nothing)
                    Dim Ret As UInt32 = CType(mmPout.Properties("ReturnValue").Value, System.UInt32)
                    If Ret = 0 Then
                        ' Always eight zero-padded lowercase digits, e.g. 255 gives
                        ' "0x000000ff".
                        retStr = "0x" & CType(mmPout.Properties("uValue").Value, UInt32).ToString("x8")
                    Else
                        System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue Err 0x" & Hex(Ret))
                    End If

                ' The provider returns this value with environment variables already expanded
                ' on the target computer.
                Case EnumTypes.REG_EXPAND_SZ
                    Dim MMPin = m_mc.GetMethodParameters("GetExpandedStringValue")
                    Dim mmPout As ManagementBaseObject
                    MMPin.SetPropertyValue("hDefKey", m_HiveKey)
                    MMPin.SetPropertyValue("sSubKeyName", m_SubKeyName)
                    MMPin.SetPropertyValue("sValueName", KeyName)
                    mmPout = m_mc.InvokeMethod("GetExpandedStringValue", MMPin, Nothing)
                    Dim Ret As UInt32 = CType(mmPout.Properties("ReturnValue").Value, System.UInt32)
                    If Ret = 0 Then
                        retStr = CStr(mmPout.Properties("sValue").Value)
                    Else
                        System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue Err 0x" & Hex(Ret))
                    End If
                Case EnumTypes.REG_MULTI_SZ
                    Dim MMPin = m_mc.GetMethodParameters("GetMultiStringValue")
                    Dim mmPout As ManagementBaseObject
                    MMPin.SetPropertyValue("hDefKey", m_HiveKey)
                    MMPin.SetPropertyValue("sSubKeyName", m_SubKeyName)
                    MMPin.SetPropertyValue("sValueName", KeyName)
                    mmPout = m_mc.InvokeMethod("GetMultiStringValue", MMPin, Nothing)
                    Dim Ret As UInt32 = CType(mmPout.Properties("ReturnValue").Value, System.UInt32)
                    If Ret = 0 Then
                        Dim strings() As String = CType(mmPout.Properties("sValue").Value, String())
                        For Each s In strings
                            ' Each string is followed by a comma, e.g. "a" and "b" give
                            ' "a,b,"; an empty array leaves the result Nothing.
                            retStr = retStr & s & ","
                        Next
                    Else
                        System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue Err 0x" & Hex(Ret))
                    End If

                Case EnumTypes.REG_SZ
                    Dim MMPin = m_mc.GetMethodParameters("GetStringValue")
                    Dim mmPout As ManagementBaseObject
                    MMPin.SetPropertyValue("hDefKey", m_HiveKey)
                    MMPin.SetPropertyValue("sSubKeyName", m_SubKeyName)
                    MMPin.SetPropertyValue("sValueName", KeyName)
                    mmPout = m_mc.InvokeMethod("GetStringValue", MMPin, Nothing)
                    Dim Ret As UInt32 = CType(mmPout.Properties("ReturnValue").Value, System.UInt32)
                    If Ret = 0 Then
                        retStr = CStr(mmPout.Properties("sValue").Value)
                    Else
                        System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue Err 0x" & Hex(Ret))
                    End If
                Case Else
                    ' REG_QWORD and the other unhandled kinds end here and return Nothing.
                    System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue Unknown type " & m_SubKeyTypes(Index))
            End Select

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(cMyClass & "GetSubKeyValue Err " & ex.Message)
        End Try
        Return retStr
    End Function

End Class

Public Delegate Sub AssetToXMLComplete(ByVal Status As String)
Public Delegate Sub AssetToXMLEventHandler(ByVal sender As Object, ByVal e As AssetToXMLEventArgs)
Public Delegate Sub AuditComplete()
''' <summary>
''' Names is ByRef, so a handler can replace the caller's object, not only change it;
''' DBCallComplete passes JobStatus the same way.
''' </summary>
Public Delegate Sub CallBack(ByRef Names As ServerNodes.ServerNames)
Public Delegate Sub CreateDBEventHandler(ByVal sender As Object, ByVal e As CreateDBEventArgs)
Public Delegate Sub CreateDBComplete()
Public Delegate Sub DBCallComplete(ByRef JobStatus As DBAccess.JobInfo)

Public Enum LoadAssetType
    FromXMLDoc
    CheckINVFile
    LoadInvFile
End Enum
Public Delegate Sub LoadAssetCountHandler(ByVal sender As Object, ByVal e As LoadAssetCountEventArgs)
Public Delegate Sub LoadAssetComplete()
Public Delegate Sub LoadAssetEventHandler(ByVal sender As Object, ByVal e As LoadAssetEventArgs)
Public Delegate Sub RefreshComplete()
Public Delegate Sub RefreshEventHandler(ByVal sender As Object, ByVal e As RefreshEventArgs)
Public Delegate Sub RemoteAuditEventHandler(ByVal sender As Object, ByVal e As RemoteAuditEventArgs)
