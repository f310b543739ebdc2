Module Msg

    ''' <summary>
    ''' Application window-message IDs numbered consecutively from &amp;H400, the start of the
    ''' Windows WM_USER range, so they stay clear of system messages.
    ''' </summary>
    Public Const WM_DBJOBCOMPLETE As Integer = &H400
    Public Const WM_REFRESH As Integer = &H400 + 1
    Public Const WM_CREATENEWDB As Integer = &H400 + 2
    Public Const WM_AUTOLOADER_START As Integer = &H400 + 3
    Public Const WM_LICENCE_CHECK As Integer = &H400 + 4

    Public Const WM_LICENCE_LIMIT As Integer = &H400 + 5
    Public Const WM_SELFAUDITNETWORKSCAN As Integer = &H400 + 6
    Public Const WM_TREE_REFRESH_REQUIRED As Integer = &H400 + 7
    Public Const WM_UPDATE_IMPORTSTATUS As Integer = &H400 + 8

End Module
