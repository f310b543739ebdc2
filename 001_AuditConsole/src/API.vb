Imports System.Text

Module API

    Const cModule As String = "API."
    ''' <summary>
    ''' Capacity of the StringBuilder that FindExecutable fills with the program path.
    ''' </summary>
    Private Const MAX_PATH As Integer = 260

    ''' <summary>
    ''' FindExecutable returns 32 or less on failure; these are the failure codes that get their own
    ''' messages.
    ''' </summary>
    Private Const SE_ERR_FNF As Integer = 2       'file not found
    Private Const SE_ERR_NOASSOC As Integer = 31  'no association for file extension
    Private Const SE_ERR_OOM As Integer = 8       'Out of memory error

    ''' <summary>
    ''' Tells FormatMessage to take the text for dwMessageId from the system message table, so
    ''' lpSource is passed as 0.
    ''' </summary>
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000

    Declare Auto Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer

    Public Declare Auto Function FormatMessage Lib "kernel32" _
    (ByVal dwFlags As Integer, ByVal lpSource As Integer, ByVal dwMessageId As Integer, _
   ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer, _
   ByVal Arguments As Integer) As Integer

    Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, _
                            ByVal wParam As Short, ByVal lParam As Integer) As Boolean
        Return Global.Win32.User32.PostMessage(hWnd, Msg, wParam, lParam)
    End Function


    Function FindExecutable(ByVal lpFile As String, ByVal lpDirectory As String, _
        ByVal lpResult As StringBuilder) As Integer
        Return Global.Win32.Shell32.FindExecutable(lpFile, lpDirectory, lpResult)
    End Function

    ''' <summary>
    ''' Looks up the system text for a Windows error code using a 256-character buffer of spaces;
    ''' FormatMessage returns the number of characters written, and Left$ keeps just those.
    ''' </summary>
    Public Function ErrorMessage(ByVal lCode As Integer) As String
        Dim lSize As Integer
        Dim sMessage As String
        Dim sResult As String

        sResult = Space(256)
        lSize = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, lCode, 0, sResult, 256, 0)

        If lSize > 0 Then
            sMessage = Left$(sResult, lSize)
        Else
            ' A zero count means the code has no system text or the call failed.
            sMessage = "Error not found."
        End If

        ' Passing Nothing to TrimEnd removes trailing white space, including the line break that
        ' system messages end with.
        sMessage = sMessage.TrimEnd(Nothing)

        System.Diagnostics.Trace.WriteLine(cModule & "ErrorMessage '" & sMessage & "'")
        ErrorMessage = sMessage
    End Function

    ''' <summary>
    ''' Returns the path of the program associated with FileName, or an empty string after any
    ''' failure, which is only traced.
    ''' </summary>
    Public Function FindAssociatedApplication(ByVal FileName As String) As String
        Dim lvRet As Integer
        Dim sMessage As String
        Dim obj As StringBuilder

        Try
            System.Diagnostics.Trace.WriteLine(cModule & "FindAssociatedApplication '" & FileName & "'")

            obj = New StringBuilder(MAX_PATH)
            ' vbNullString passes a null directory; obj needs MAX_PATH capacity to receive the
            ' result.
            lvRet = FindExecutable(FileName, vbNullString, obj)

            ' Figure out of the function succeeded. If so, show the user
            ' the name of the file that should be opened to handle the
            ' file (otherwise, we'll get a general protection fault in
            ' Windows).

            If lvRet > 32 Then
                Return obj.ToString
            Else
                ' An error occured. Find out what kind of error occured.
                sMessage = "Unknown error."

                ' Codes other than the three listed keep the "Unknown error." text.
                Select Case lvRet
                    Case SE_ERR_FNF
                        sMessage = "File not found."
                    Case SE_ERR_NOASSOC
                        sMessage = "No file association found."
                    Case SE_ERR_OOM
                        sMessage = "Out of memory."
                End Select
                System.Diagnostics.Trace.WriteLine(cModule & "FindAssociatedApplication Err " & sMessage)
            End If

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(cModule & "FindAssociatedApplication Err " & ex.Message)

        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Registry key handles are passed as 32-bit Integer values in these declarations.
    ''' </summary>
    Declare Auto Function RegConnectRegistry Lib "advapi32.dll" (ByVal lpMachineName As String, ByVal hKey As Integer, ByRef phkResult As Integer) As Integer
    Declare Auto Function RegOpenKeyEx Lib "advapi32.dll" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer 'Opens the Registry Key.
    Declare Auto Function RegQueryValueEx Lib "advapi32.dll" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer  'Queries the Registry Value Names and Values.
    Declare Auto Function RegEnumKeyEx Lib "advapi32.dll" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpName As String, ByRef lpcbName As Integer, ByVal lpReserved As Integer, ByVal lpClass As String, ByRef lpcbClass As Integer, ByRef lpftLastWriteTime As Long) As Integer

End Module
