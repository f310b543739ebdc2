Public Class RemoteReg
    Const cMyClass As String = "RemoteReg."

    Private m_RemoteSystem As String
    Private m_hKey As Integer
    Private Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Private Const HKEY_CURRENT_USER As Integer = &H80000001
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Private Const HKEY_USERS As Integer = &H80000003
    'Access rights and values masks
    Private Const KEY_QUERY_VALUE As Short = &H1S
    Private Const KEY_SET_VALUE As Short = &H2S
    Private Const KEY_CREATE_SUB_KEY As Short = &H4S
    Private Const KEY_ENUMERATE_SUB_KEY As Short = &H8S
    Private Const KEY_NOTIFY As Short = &H10S
    Private Const KEY_CREATE_LINK As Short = &H20S
    Private Const KEY_ALL_ACCESS As Short = &H3FS
    Private Const REG_SZ As Integer = 1
    Public Const ERROR_SUCCESS As Short = 0
    Public Const ERROR_FILE_NOT_FOUND As Short = 2
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const ERROR_NO_MORE_ITEMS As Integer = 259

    Public Sub New()
        m_hKey = 0
        m_RemoteSystem = Nothing
    End Sub

    Public Function OpenRemoteReg(ByVal SystemName As String) As Integer
        Trace.WriteLine(cMyClass + "OpenRemoteReg '" + SystemName + "'")

        Dim ResultCode As Integer = -1
        Try
            '*** Close any previously open registry
            Call CloseRemoteReg()
            ResultCode = RegConnectRegistry(SystemName, HKEY_LOCAL_MACHINE, m_hKey)
            If ResultCode <> ERROR_SUCCESS Then
                Trace.WriteLine(cMyClass + "OpenRemoteReg Error (" & ResultCode & ") " & API.ErrorMessage(ResultCode))
            Else
                m_RemoteSystem = SystemName
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass + "OpenRemoteReg", ex, False)
        End Try
        Trace.WriteLine(cMyClass + "OpenRemoteReg Result " & ResultCode)
        Return ResultCode
    End Function

    Public Function CloseRemoteReg() As Integer
        Dim ResultCode As Integer = 0
        If m_RemoteSystem IsNot Nothing Then
            Trace.WriteLine(cMyClass + "CloseRemoteReg '" + m_RemoteSystem + "'")
            If m_hKey <> 0 Then
                ResultCode = RegCloseKey(m_hKey)
                If ResultCode <> ERROR_SUCCESS Then
                    Trace.WriteLine(cMyClass + "CloseRemoteReg Error (" & ResultCode & ") " & API.ErrorMessage(ResultCode))
                End If
            End If
            m_hKey = 0
            m_RemoteSystem = Nothing
        End If
        Return ResultCode
    End Function

    Public Function GetKey(ByVal Key As String, ByVal Item As String, ByRef Value As String) As Integer
        Dim ResultCode As Integer = -1
        Dim hSubkey As Integer
        Value = Nothing
        If m_RemoteSystem Is Nothing Then
            Return ResultCode
        End If

        Trace.WriteLine(cMyClass + "GetKey Key = " & Key)
        ResultCode = RegOpenKeyEx(m_hKey, Key, 0, KEY_QUERY_VALUE, hSubkey)
        If ResultCode = ERROR_SUCCESS Then

            '*** Try to get the value 
            Dim vBuffer As String = New String(" "c, 255)
            ResultCode = RegQueryValueEx(hSubkey, Item, 0, REG_SZ, vBuffer, 255)

            '*** If an error retriving the data, log an error message
            If ResultCode = ERROR_SUCCESS Then
                Value = RemoveNullInString(vBuffer)
            Else
                Trace.WriteLine(cMyClass + "GetKey Error (" & ResultCode & ") " & API.ErrorMessage(ResultCode))
            End If
            ' The subkey handle is released whether or not the value could be read, while the root
            ' handle stays open for further calls.
            Call RegCloseKey(hSubkey)
            Trace.WriteLine(cMyClass + "GetKey Value '" + Value + "'")
        Else
            Trace.WriteLine(cMyClass + "GetKey Error (" & ResultCode & ") " & API.ErrorMessage(ResultCode))
        End If
        Return ResultCode
    End Function

    ''' <summary>
    ''' Returns Nothing and sets ErrorMess when no connection is open or the key cannot be opened;
    ''' otherwise returns an array of the subkey names collected, which can be empty, and leaves
    ''' ErrorMess unchanged.
    ''' </summary>
    Public Function GetSubKeyNames(ByVal Key As String, ByRef ErrorMess As String) As String()
        Dim ResultCode As Integer = -1
        Dim hSubkey As Integer
        Dim Index As Integer
        Dim strName As String
        Dim LastWrite As Long
        Dim AL As ArrayList = New ArrayList
        Dim SKeys As String()

        If m_RemoteSystem Is Nothing Then
            ErrorMess = "Remote system name not set"
            Return Nothing
        End If

        Trace.WriteLine(cMyClass + "GetSubKeyNames Key '" & Key & "'")

        ResultCode = RegOpenKeyEx(m_hKey, Key, 0, KEY_ENUMERATE_SUB_KEY, hSubkey)
        If ResultCode <> ERROR_SUCCESS Then
            ErrorMess = "Error (" & ResultCode & ") " & API.ErrorMessage(ResultCode)
            Trace.WriteLine(cMyClass + "GetSubKeyNames " + ErrorMess)
            Return Nothing
        End If
        Index = 0

        ' Loop through to get all of the keys.  Buffers are initially set to 255.
        Dim strKey As String = New String(" "c, 255)
        Do
            ' Only an ERROR_SUCCESS or ERROR_MORE_DATA result records a name and moves to the next index;
            ' ERROR_NO_MORE_ITEMS or any other code ends the loop, and the names already collected
            ' are still returned.
            ResultCode = RegEnumKeyEx(hSubkey, Index, strKey, "255", 0, "0", 0, LastWrite)
            If ResultCode = ERROR_NO_MORE_ITEMS Then
                Exit Do
            ElseIf ResultCode = ERROR_SUCCESS OrElse ResultCode = ERROR_MORE_DATA Then
                strName = RemoveNullInString(strKey)
                Trace.WriteLine(cMyClass + "GetSubKeyNames [" & Index & "] " & strName)
                AL.Add(strName)
                Index = Index + 1
            Else
                Trace.WriteLine(cMyClass + "GetSubKeyNames Error (" & ResultCode & ") " & API.ErrorMessage(ResultCode))
                Exit Do
            End If
        Loop While ResultCode = ERROR_SUCCESS OrElse ResultCode = ERROR_MORE_DATA
        Call RegCloseKey(hSubkey)
        SKeys = CType(Array.CreateInstance(GetType(String), AL.Count), String())
        For Index = 0 To AL.Count - 1
            SKeys(Index) = CStr(AL(Index))
        Next
        Return SKeys
    End Function

    ''' <summary>
    ''' Returns the part of StrIn before its first null character, or all of StrIn when it has
    ''' none; for example "abc" followed by a null and trailing spaces gives "abc".
    ''' </summary>
    Public Function RemoveNullInString(ByVal StrIn As String) As String
        Dim CharIn As Char
        Dim I As Integer
        Dim StrOut As String = StrIn ' Initialize the return value.

        For I = 0 To StrIn.Length - 1
            ' Read characters from the original string one at a time.
            CharIn = StrIn(I)

            If CharIn = Chr(0) Then
                ' We encountered a null character in the original string, return output.
                StrOut = StrIn.Substring(0, I)
                Exit For
            End If
        Next I
        Return StrOut
    End Function
End Class
