' Stand-in for WMI's StdRegProv registry provider (root\default): the methods the Audit Console
' invokes (EnumKey, EnumValues, Get{String,ExpandedString,MultiString,DWORD,QWORD,Binary}Value),
' with their in- and out-parameters and return codes, read from the registry Mono keeps for this
' machine (Microsoft.Win32.Registry: ~/.mono/registry, /etc/mono/registry or $MONO_REGISTRY_PATH).
Imports System.Linq
Imports Microsoft.Win32

Namespace System.Management

    Friend Module StdRegProv

        Private Const TypeMismatch As UInteger = &H80041005UI

        Private Function Param(o As ManagementBaseObject, name As String, type As CimType, Optional isArray As Boolean = False, Optional value As Object = Nothing) As ManagementBaseObject
            o.Properties.Add(New PropertyData(name, type, isArray, value))
            Return o
        End Function

        ''' <summary>The in-parameters of a method; hDefKey defaults to HKEY_LOCAL_MACHINE as in WMI.</summary>
        Friend Function InParameters(className As String, methodName As String) As ManagementBaseObject
            If Not String.Equals(className, "StdRegProv", StringComparison.OrdinalIgnoreCase) Then Throw New ManagementException(ManagementStatus.NotFound, "Not found ")
            Dim o As New ManagementBaseObject("__PARAMETERS", "root\DEFAULT")
            Param(o, "hDefKey", CimType.UInt32, False, &H80000002UI)
            Param(o, "sSubKeyName", CimType.String)
            Select Case methodName
                Case "EnumKey", "EnumValues"
                Case "GetStringValue", "GetExpandedStringValue", "GetMultiStringValue", "GetDWORDValue", "GetQWORDValue", "GetBinaryValue"
                    Param(o, "sValueName", CimType.String)
                Case Else
                    ' Methods outside this list, including the writing ones such as
                    ' SetStringValue, CreateKey and DeleteKey and also CheckAccess, throw
                    ' InvalidMethod here, though WMI's StdRegProv provides them.
                    Throw New ManagementException(ManagementStatus.InvalidMethod, "Invalid method ")
            End Select
            Return o
        End Function

        Private Function Hive(hDefKey As UInteger) As RegistryKey
            Select Case hDefKey
                Case &H80000000UI : Return Registry.ClassesRoot
                Case &H80000001UI : Return Registry.CurrentUser
                Case &H80000002UI : Return Registry.LocalMachine
                Case &H80000003UI : Return Registry.Users
                Case &H80000005UI : Return Registry.CurrentConfig
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>Runs a method. ReturnValue: 0 done, 2 key not found, 1 value not found, 0x80041005 wrong value type.</summary>
        Friend Function Invoke(className As String, methodName As String, inParams As ManagementBaseObject) As ManagementBaseObject
            If inParams Is Nothing Then inParams = InParameters(className, methodName)
            InParameters(className, methodName) ' checks class and method
            Dim out As New ManagementBaseObject("__PARAMETERS", "root\DEFAULT")
            Param(out, "ReturnValue", CimType.UInt32, False, 0UI)
            Dim valueName As String = Nothing
            Select Case methodName
                Case "EnumKey" : Param(out, "sNames", CimType.String, True)
                Case "EnumValues" : Param(out, "sNames", CimType.String, True) : Param(out, "Types", CimType.SInt32, True)
                Case "GetStringValue", "GetExpandedStringValue" : Param(out, "sValue", CimType.String)
                Case "GetMultiStringValue" : Param(out, "sValue", CimType.String, True)
                Case "GetDWORDValue" : Param(out, "uValue", CimType.UInt32)
                Case "GetQWORDValue" : Param(out, "uValue", CimType.UInt64)
                Case "GetBinaryValue" : Param(out, "uValue", CimType.UInt8, True)
            End Select
            If methodName.StartsWith("Get") Then valueName = If(CStr(inParams.GetPropertyValue("sValueName")), "")

            Dim root As RegistryKey = Hive(Convert.ToUInt32(If(inParams.GetPropertyValue("hDefKey"), &H80000002UI)))
            Dim subKey As String = If(CStr(inParams.GetPropertyValue("sSubKeyName")), "").Trim("\"c)
            Dim key As RegistryKey = Nothing
            Try
                If root IsNot Nothing Then key = If(subKey.Length = 0, root, root.OpenSubKey(subKey))
            Catch
                ' Any failure to open the key, access denied included, yields ReturnValue 2 here,
                ' whereas WMI's StdRegProv returns 5 when access is denied.
                key = Nothing
            End Try
            If key Is Nothing Then
                out("ReturnValue") = 2UI
                Return out
            End If
            Try
                Select Case methodName
                    Case "EnumKey"
                        Dim names As String() = key.GetSubKeyNames()
                        out("sNames") = If(names.Length = 0, Nothing, names)
                    Case "EnumValues"
                        Dim names As String() = key.GetValueNames()
                        If names.Length > 0 Then
                            out("sNames") = names
                            out("Types") = Array.ConvertAll(names, Function(n) Math.Max(CInt(key.GetValueKind(n)), 0))
                        End If
                    Case Else
                        ' Value names are matched ignoring case, as in the Windows registry.
                        valueName = key.GetValueNames().FirstOrDefault(Function(n) n.Equals(valueName, StringComparison.OrdinalIgnoreCase))
                        If valueName Is Nothing Then
                            out("ReturnValue") = 1UI
                            Return out
                        End If
                        Dim kind As RegistryValueKind = key.GetValueKind(valueName)
                        Dim v As Object = key.GetValue(valueName)
                        Dim ok As Boolean = True
                        Select Case methodName
                            Case "GetStringValue" : ok = kind = RegistryValueKind.String
                            Case "GetExpandedStringValue" : ok = kind = RegistryValueKind.ExpandString
                            Case "GetMultiStringValue" : ok = kind = RegistryValueKind.MultiString
                            Case "GetBinaryValue" : ok = kind = RegistryValueKind.Binary
                            Case "GetDWORDValue"
                                ok = kind = RegistryValueKind.DWord
                                If ok Then v = BitConverter.ToUInt32(BitConverter.GetBytes(Convert.ToInt32(v)), 0)
                            Case "GetQWORDValue"
                                ok = kind = RegistryValueKind.QWord
                                If ok Then v = BitConverter.ToUInt64(BitConverter.GetBytes(Convert.ToInt64(v)), 0)
                        End Select
                        If ok Then out(If(methodName.EndsWith("StringValue"), "sValue", "uValue")) = v Else out("ReturnValue") = TypeMismatch
                End Select
            Finally
                If key IsNot root Then key.Close()
            End Try
            Return out
        End Function

    End Module

End Namespace
