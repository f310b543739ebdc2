Imports CommonRoutines.CommonApp

Module AgentUtils

    Const cMyClass As String = "AgentUtils."

    ''' <summary>
    ''' Reads four bytes little-endian, with Bytes(Offset) as the lowest byte; e.g. 78 56 34 12
    ''' (hex) gives &amp;H12345678. Shifts on Integer don't check overflow, so a top byte of
    ''' &amp;H80 or more makes the result negative.
    ''' </summary>
    Public Function BytesToInt32(ByVal Bytes As Byte(), ByVal Offset As Integer) As Integer
        Dim lValue As Integer

        lValue = CInt(Bytes(Offset + 3))
        lValue = lValue << 8
        lValue = lValue Or CInt(Bytes(Offset + 2))
        lValue = lValue << 8
        lValue = lValue Or CInt(Bytes(Offset + 1))
        lValue = lValue << 8
        lValue = lValue Or CInt(Bytes(Offset + 0))

        Return lValue
    End Function
    ''' <summary>
    ''' Writes value as four little-endian bytes at Offset to Offset + 3, the inverse of
    ''' BytesToInt32; &amp;H12345678 becomes 78 56 34 12.
    ''' </summary>
    Public Sub Int32ToBytes(ByVal value As Integer, ByVal Bytes As Byte(), ByVal Offset As Integer)

        Bytes(Offset) = CType(value And &HFF, Byte)
        Dim val1 As Integer = value And CInt(&HFF00)
        val1 = val1 >> 8
        Bytes(Offset + 1) = CType(val1, Byte)
        val1 = value And CInt(&HFF0000)
        val1 = val1 >> 16
        Bytes(Offset + 2) = CType(val1, Byte)
        ' &HFF000000 is a negative Integer literal and >> is arithmetic on Integer, so the shift
        ' fills with sign bits; the And &HFF keeps only the top byte, e.g. -1 gives 255 rather
        ' than -1.
        val1 = value And CInt(&HFF000000)
        val1 = (val1 >> 24) And &HFF
        Bytes(Offset + 3) = CType(val1, Byte)

    End Sub

    ''' <summary>
    ''' Two-byte little-endian read; a high byte of &amp;H80 or more shifts into the sign bit and
    ''' yields a negative Short, e.g. FE FF gives -2.
    ''' </summary>
    Public Function BytesToInt16(ByVal Bytes As Byte(), ByVal Offset As Integer) As Short
        Dim lValue As Short

        lValue = CShort(Bytes(Offset + 1))
        lValue = lValue << 8
        lValue = lValue Or CShort(Bytes(Offset))

        Return lValue
    End Function
    ''' <summary>
    ''' Value is widened to Integer with its sign, so masking with &amp;HFF00 before the shift keeps
    ''' just the high byte; -2 is written as FE FF.
    ''' </summary>
    Public Sub Int16ToBytes(ByVal Value As Short, ByVal Bytes As Byte(), ByVal Offset As Integer)

        Bytes(Offset) = CType(Value And &HFF, Byte)
        Dim val1 As Integer = Value And CInt(&HFF00)
        val1 = val1 >> 8
        Bytes(Offset + 1) = CType(val1, Byte)

    End Sub


    ''' <summary>
    ''' Returns one byte per character plus a trailing zero, as GetBytesFromString builds it.
    ''' </summary>
    Public Function StringToByte(ByVal Value As String) As Byte()
        Dim ByteArray As Byte()

        ByteArray = EightBitsEncoding.GetBytesFromString(Value)
        Return ByteArray

    End Function


    ''' <summary>
    ''' Writes Value into a fixed field of MaxLen bytes at Offset; the whole field is zeroed first
    ''' so that unused bytes become padding.
    ''' </summary>
    Public Sub CopyStringToBytes(ByVal Value As String, ByVal Bytes As Byte(), ByVal Offset As Integer, ByVal MaxLen As Integer, ByVal NullTerminate As Boolean)
        Dim len As Integer
        Dim i As Integer

        len = Value.Length
        Try
            For i = 0 To MaxLen - 1
                Bytes(Offset + i) = 0
            Next

            'Null terminate the string
            If (NullTerminate = True) Then
                ' Keeping at most MaxLen - 1 characters leaves the field's last byte as the zero
                ' written above; e.g. "ABCDEF" with MaxLen 4 is stored as A B C 0.
                If (len > (MaxLen - 1)) Then
                    len = MaxLen - 1
                End If
            ElseIf (len >= MaxLen) AndAlso (MaxLen > 0) Then
                len = MaxLen - 1
            End If
            ' The copy writes len characters and then one zero byte, so the write ends inside the
            ' field; without NullTerminate a full field's last character is stored afterwards.
            EightBitsEncoding.GetBytesFromString(Value, 0, len, Bytes, Offset)
            If (NullTerminate = False) AndAlso (MaxLen > 0) AndAlso (Value.Length >= MaxLen) Then
                Bytes(Offset + MaxLen - 1) = EightBitsEncoding.GetBytesFromString(Value.Substring(MaxLen - 1, 1))(0)
            End If
        Catch ex As Exception
            ' Errors such as an index past the array are only traced; the field may be left
            ' cleared or partly written, and nothing is returned to the caller.
            Trace.WriteLine(cMyClass & "CopyStringToBytes Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads at most Len bytes from Offset and stops at the first zero, so padded fixed fields come
    ''' back without their trailing zeros.
    ''' </summary>
    Public Function ByteToString(ByVal Bytes As Byte(), ByVal Offset As Integer, ByVal Len As Integer) As String
        Dim str As String

        str = EightBitsEncoding.GetStringFromBytes(Bytes, Offset, Len, False)
        Return str
    End Function

    ''' <summary>
    ''' Returns the text up to, not including, the MaxArgs-th comma within the first len bytes, or
    ''' all len bytes if fewer commas are found; e.g. "a,b,c" with MaxArgs 2 gives "a,b". A zero
    ''' byte before that point ends the string early.
    ''' </summary>
    Public Function LoadArgs(ByVal bytes() As Byte, ByVal offset As Integer, ByVal len As Integer, ByVal MaxArgs As Integer) As String
        Dim i As Integer
        Dim count As Integer = 0
        For i = 0 To len - 1
            If (bytes(offset + i) = Asc(",")) Then
                count = count + 1
                If (count >= MaxArgs) Then
                    Exit For
                End If
            End If
        Next

        ' After Exit For, i is the index of the comma; when the loop runs to its end, i is len.
        ' Either way it is the number of bytes to convert.
        LoadArgs = EightBitsEncoding.GetStringFromBytes(bytes, offset, i, False)
    End Function
    ''' <summary>
    ''' Counts comma-separated items: one trailing comma is dropped, any remaining text counts as
    ''' one item, and each comma adds one; "a,b," gives 2 and "" gives 0.
    ''' </summary>
    Public Function CountArgs(ByVal Input As String, ByVal CharToCount As Char) As Integer
        Dim iCount As Integer = 0
        Dim idx As Integer = 0

        'remove the last , if any...
        If (Input.EndsWith(",")) Then
            Input = Input.Remove(Input.Length - 1, 1)
        End If

        If (Input.Length > 0) Then
            iCount = 1
        End If
        Do
            ' Searching from idx + 1 after each hit moves past the comma just counted; IndexOf
            ' returns -1 when none remain, which ends the loop.
            idx = Input.IndexOf(",", idx)
            If (idx >= 0) Then
                iCount = iCount + 1
                idx = idx + 1
            End If
        Loop While (idx >= 0)

        Return iCount
    End Function

End Module

''' <summary>
''' Moves the shared Agent_ settings to and from a single-row AgentProfile table and stores it with
''' the two questionnaire tables in one XML file.
''' </summary>
Public Class AgentProfile
    Const cMyClass As String = "AgentProfile."
    Const cMasterAgentProfile As String = "\MasterAgentProfile.xml"
    ''' <summary>
    ''' Returns an empty string on success and the exception message on failure. When the file lacks
    ''' three tables or one AgentProfile row, it also returns an empty string, only tracing the
    ''' reason, and leaves the ByRef tables as passed in.
    ''' </summary>
    Public Function LoadFromFile(ByVal FileName As String, ByRef dtQuestionnaire As DataTable, ByRef dtQuestionnaireDropDown As DataTable) As String
        Dim ErrMsg As String
        Try
            Trace.WriteLine(cMyClass & "LoadFromFile")
            ErrMsg = ""
            Dim ds As New DataSet
            Dim dRow As DataRow
            Dim t As DataTable

            ' With the schema that SaveToFile embeds, ReadXml restores the column types as well as
            ' the rows.
            ds.ReadXml(FileName)
            If (ds.Tables.Count <> 3) Then
                Trace.WriteLine(cMyClass & "LoadFromFile Failed to load two tables")
                For Each t In ds.Tables
                    Trace.WriteLine(cMyClass & "LoadFromFile TableName '" & t.TableName & "'")
                Next
                Exit Try
            End If


            ' Load the Agent profile
            If (ds.Tables("AgentProfile").Rows.Count <> 1) Then
                Trace.WriteLine(cMyClass & "LoadFromFile Failed to load agent config")
                Exit Try
            End If

            ' Index 0 is used rather than the name; SaveToFile adds AgentProfile before the two
            ' copied tables, so in files it writes that table comes first. A file with no table
            ' named AgentProfile already fails at the row-count check, where the null reference's
            ' message is returned.
            dRow = ds.Tables(0).Rows(0)
            LoadFields(dRow)

            'Load the questionnaire  and behavior dropdown tables.

            dtQuestionnaire = ds.Tables("Questionnaire")
            ' Both ByRef tables are replaced by tables that still belong to ds; a table name
            ' absent from the file yields Nothing.
            dtQuestionnaireDropDown = ds.Tables("QuestionnaireDropDown")

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "LoadFromFile Err " & ex.Message)
            ErrMsg = ex.Message
        End Try
        Return ErrMsg
    End Function
    ''' <summary>
    ''' Copies each column of the profile row into its Agent_ setting, using the same column names
    ''' that SaveToFile writes. With On Error Resume Next, a missing column, a DBNull or a failed
    ''' conversion skips just that assignment and keeps the setting's previous value.
    ''' </summary>
    Private Sub LoadFields(ByRef dr As DataRow)
        On Error Resume Next

        Agent_AuditLevel = CInt(dr.Item("AuditLevel"))
        Agent_HardFreq = CInt(dr.Item("HardFreq"))
        Agent_HardEveryNDays = CByte(dr.Item("HardEveryNDays"))
        Agent_SoftFreq = CInt(dr.Item("SoftFreq"))
        Agent_SoftEveryNDays = CByte(dr.Item("SoftEveryNDays"))
        Agent_AuditTrigger = CBool(dr.Item("AuditTrigger"))
        Agent_StartDate = CStr(dr.Item("StartDate"))
        Agent_EndDate = CStr(dr.Item("EndDate"))
        Agent_AuditMessage = CBool(dr.Item("AuditMessage"))
        Agent_AuditTitle = CStr(dr.Item("AuditTitle"))
        Agent_AuditText = CStr(dr.Item("AuditText"))
        Agent_Questionnaire = CBool(dr.Item("Questionnaire"))
        Agent_DataLocation = CShort(dr.Item("DataLocation"))
        Agent_DataFolder = CStr(dr.Item("DataFolder"))
        Agent_UserName = CStr(dr.Item("UserName"))
        Agent_Password = CStr(dr.Item("Password"))
        Agent_SaveFolder = CStr(dr.Item("SaveFolder"))
        Agent_TrackFile = CStr(dr.Item("TrackFile"))
        Agent_CaptureFile = CStr(dr.Item("CaptureFile"))
        Agent_CaptureType = CStr(dr.Item("CaptureType"))
        Agent_CaptureLoc = CStr(dr.Item("CaptureLoc"))
        Agent_GenerateLog = CBool(dr.Item("GenerateLog"))
        Agent_LogFilePath = CStr(dr.Item("LogFilePath"))
        Agent_RetryAttempts = CInt(dr.Item("RetryAttempts"))
        Agent_RetryTimeOut = CInt(dr.Item("RetryTimeOut"))
        Agent_ExtAvailable = CStr(dr.Item("ExtAvailable"))
        Agent_ExtSelected = CStr(dr.Item("ExtSelected"))
        Agent_ExcludedFolderAndFiles = CStr(dr.Item("ExcludedFolderAndFiles"))
        Agent_SpecifyIniPath = CBool(dr.Item("SpecifyIniPath"))
        Agent_IniFilePath = CStr(dr.Item("IniFilePath"))
        Agent_DefaultIDType = CInt(dr.Item("DefaultIDType"))
        Agent_FilePath = CBool(dr.Item("FilePath"))
        Agent_FileSize = CBool(dr.Item("FileSize"))
        Agent_MagicNumber = CBool(dr.Item("MagicNumber"))
        Agent_FileVersion = CBool(dr.Item("FileVersion"))
        Agent_CompanyName = CBool(dr.Item("CompanyName"))
        Agent_InternalName = CBool(dr.Item("InternalName"))
        Agent_OriginalFileName = CBool(dr.Item("OriginalFileName"))
        Agent_ProductVersion = CBool(dr.Item("ProductVersion"))
        Agent_ProductName = CBool(dr.Item("ProductName"))
        Agent_LanguageID = CBool(dr.Item("LanguageID"))
        Agent_CodePage = CBool(dr.Item("CodePage"))
        Agent_LastWriteTime = CBool(dr.Item("LastWriteTime"))
        Agent_LastAccessTime = CBool(dr.Item("LastAccessTime"))
        Agent_CreateTime = CBool(dr.Item("CreateTime"))
        Agent_EXEType = CBool(dr.Item("EXEType"))
        Agent_Description = CBool(dr.Item("Description"))
        Agent_UseWMI = CBool(dr.Item("UseWMI"))
        Agent_UseNonWMI = CBool(dr.Item("UseNonWMI"))

    End Sub

    ''' <summary>
    ''' Writes one XML file whose DataSet, named AgentConfiguration, holds the AgentProfile table
    ''' first and then the two questionnaire tables. The column names must match what LoadFields
    ''' reads, and the table order must match LoadFromFile's use of Tables(0). Returns an empty
    ''' string on success or the exception message.
    ''' </summary>
    Public Function SaveToFile(ByVal Filename As String, ByVal dtQuestionnaire As DataTable, ByVal dtQuestionnaireDropDown As DataTable) As String
        Try
            Dim ErrMsg As String
            Trace.WriteLine(cMyClass & "SaveToFile File '" & Filename & "'")
            ErrMsg = ""
            Dim ds As New DataSet("AgentConfiguration")
            Dim dr As DataRow

            ' Add and save the Agent configuration

            ds.Tables.Add("AgentProfile")
            With ds.Tables("AgentProfile")
                .Columns.Add("AuditLevel", System.Type.GetType("System.Int32"))
                .Columns.Add("HardFreq", System.Type.GetType("System.Int32"))
                .Columns.Add("HardEveryNDays", System.Type.GetType("System.Byte"))
                .Columns.Add("SoftFreq", System.Type.GetType("System.Int32"))
                .Columns.Add("SoftEveryNDays", System.Type.GetType("System.Byte"))
                .Columns.Add("AuditTrigger", System.Type.GetType("System.Boolean"))
                .Columns.Add("StartDate", System.Type.GetType("System.String"))
                .Columns.Add("EndDate", System.Type.GetType("System.String"))
                .Columns.Add("AuditMessage", System.Type.GetType("System.Boolean"))
                .Columns.Add("AuditTitle", System.Type.GetType("System.String"))
                .Columns.Add("AuditText", System.Type.GetType("System.String"))
                .Columns.Add("Questionnaire", System.Type.GetType("System.Boolean"))
                .Columns.Add("DataLocation", System.Type.GetType("System.Int32"))
                .Columns.Add("DataFolder", System.Type.GetType("System.String"))
                .Columns.Add("UserName", System.Type.GetType("System.String"))
                .Columns.Add("Password", System.Type.GetType("System.String"))
                .Columns.Add("SaveFolder", System.Type.GetType("System.String"))
                .Columns.Add("TrackFile", System.Type.GetType("System.String"))
                .Columns.Add("CaptureFile", System.Type.GetType("System.String"))
                .Columns.Add("CaptureType", System.Type.GetType("System.String"))
                .Columns.Add("CaptureLoc", System.Type.GetType("System.String"))
                .Columns.Add("GenerateLog", System.Type.GetType("System.Boolean"))
                .Columns.Add("LogFilePath", System.Type.GetType("System.String"))
                .Columns.Add("RetryAttempts", System.Type.GetType("System.Int32"))
                .Columns.Add("RetryTimeOut", System.Type.GetType("System.Int32"))
                .Columns.Add("ExtAvailable", System.Type.GetType("System.String"))
                .Columns.Add("ExtSelected", System.Type.GetType("System.String"))
                .Columns.Add("ExcludedFolderAndFiles", System.Type.GetType("System.String"))
                .Columns.Add("SpecifyIniPath", System.Type.GetType("System.Boolean"))
                .Columns.Add("IniFilePath", System.Type.GetType("System.String"))
                .Columns.Add("DefaultIDType", System.Type.GetType("System.Int32"))
                .Columns.Add("FilePath", System.Type.GetType("System.Boolean"))
                .Columns.Add("FileSize", System.Type.GetType("System.Boolean"))
                .Columns.Add("MagicNumber", System.Type.GetType("System.Boolean"))
                .Columns.Add("FileVersion", System.Type.GetType("System.Boolean"))
                .Columns.Add("CompanyName", System.Type.GetType("System.Boolean"))
                .Columns.Add("InternalName", System.Type.GetType("System.Boolean"))
                .Columns.Add("OriginalFileName", System.Type.GetType("System.Boolean"))
                .Columns.Add("ProductVersion", System.Type.GetType("System.Boolean"))
                .Columns.Add("ProductName", System.Type.GetType("System.Boolean"))
                .Columns.Add("LanguageID", System.Type.GetType("System.Boolean"))
                .Columns.Add("CodePage", System.Type.GetType("System.Boolean"))
                .Columns.Add("LastWriteTime", System.Type.GetType("System.Boolean"))
                .Columns.Add("LastAccessTime", System.Type.GetType("System.Boolean"))
                .Columns.Add("CreateTime", System.Type.GetType("System.Boolean"))
                .Columns.Add("EXEType", System.Type.GetType("System.Boolean"))
                .Columns.Add("Description", System.Type.GetType("System.Boolean"))
                .Columns.Add("UseWMI", System.Type.GetType("System.Boolean"))
                .Columns.Add("UseNonWMI", System.Type.GetType("System.Boolean"))

                ' NewRow takes this table's columns, so each Agent_ value is stored under the
                ' column of the same name; a value that can't convert to its column type throws,
                ' and the save returns that message.
                dr = ds.Tables(0).NewRow
                dr.Item("AuditLevel") = Agent_AuditLevel
                dr.Item("HardFreq") = Agent_HardFreq
                dr.Item("HardEveryNDays") = Agent_HardEveryNDays
                dr.Item("SoftFreq") = Agent_SoftFreq
                dr.Item("SoftEveryNDays") = Agent_SoftEveryNDays
                dr.Item("AuditTrigger") = Agent_AuditTrigger
                dr.Item("StartDate") = Agent_StartDate
                dr.Item("EndDate") = Agent_EndDate
                dr.Item("AuditMessage") = Agent_AuditMessage
                dr.Item("AuditTitle") = Agent_AuditTitle
                dr.Item("AuditText") = Agent_AuditText
                dr.Item("Questionnaire") = Agent_Questionnaire
                dr.Item("DataLocation") = Agent_DataLocation
                dr.Item("DataFolder") = Agent_DataFolder
                dr.Item("UserName") = Agent_UserName
                dr.Item("Password") = Agent_Password
                dr.Item("SaveFolder") = Agent_SaveFolder
                dr.Item("TrackFile") = Agent_TrackFile
                dr.Item("CaptureFile") = Agent_CaptureFile
                dr.Item("CaptureType") = Agent_CaptureType
                dr.Item("CaptureLoc") = Agent_CaptureLoc
                dr.Item("GenerateLog") = Agent_GenerateLog
                dr.Item("LogFilePath") = Agent_LogFilePath
                dr.Item("RetryAttempts") = Agent_RetryAttempts
                dr.Item("RetryTimeOut") = Agent_RetryTimeOut
                dr.Item("ExtAvailable") = Agent_ExtAvailable
                dr.Item("ExtSelected") = Agent_ExtSelected
                dr.Item("ExcludedFolderAndFiles") = Agent_ExcludedFolderAndFiles
                dr.Item("SpecifyIniPath") = Agent_SpecifyIniPath
                dr.Item("IniFilePath") = Agent_IniFilePath
                dr.Item("DefaultIDType") = Agent_DefaultIDType
                dr.Item("FilePath") = Agent_FilePath
                dr.Item("FileSize") = Agent_FileSize
                dr.Item("MagicNumber") = Agent_MagicNumber
                dr.Item("FileVersion") = Agent_FileVersion
                dr.Item("CompanyName") = Agent_CompanyName
                dr.Item("InternalName") = Agent_InternalName
                dr.Item("OriginalFileName") = Agent_OriginalFileName
                dr.Item("ProductVersion") = Agent_ProductVersion
                dr.Item("ProductName") = Agent_ProductName
                dr.Item("LanguageID") = Agent_LanguageID
                dr.Item("CodePage") = Agent_CodePage
                dr.Item("LastWriteTime") = Agent_LastWriteTime
                dr.Item("LastAccessTime") = Agent_LastAccessTime
                dr.Item("CreateTime") = Agent_CreateTime
                dr.Item("EXEType") = Agent_EXEType
                dr.Item("Description") = Agent_Description
                dr.Item("UseWMI") = Agent_UseWMI
                dr.Item("UseNonWMI") = Agent_UseNonWMI

                ' Exactly one row is added, matching LoadFromFile's single-row check.
                .Rows.Add(dr)
            End With

            ' A DataTable can belong to only one DataSet, and these may still belong to the
            ' DataSet LoadFromFile read, so copies are added; a Nothing table throws and its
            ' message is returned.
            ds.Tables.Add(dtQuestionnaire.Copy)
            ds.Tables.Add(dtQuestionnaireDropDown.Copy)
            ' WriteSchema embeds the schema so that the column types and all three tables survive
            ' a reload by LoadFromFile.
            ds.WriteXml(Filename, XmlWriteMode.WriteSchema)

            Return ""

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "SaveToFile Err " & ex.Message)
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Reloads the settings and questionnaire tables from MasterAgentProfile.xml; the constant
    ''' starts with a backslash, so AppBase is joined without adding a separator. LoadFromFile
    ''' handles its own errors, and its result is returned.
    ''' </summary>
    Public Function ResetToDefault(ByRef dtQuestionnaire As DataTable, ByRef dtQuestionnaireDropDown As DataTable) As String
        Dim ErrMsg As String

        Try
            ErrMsg = LoadFromFile(AppBase & cMasterAgentProfile, dtQuestionnaire, dtQuestionnaireDropDown)
        Catch ex As Exception
            LogError(cMyClass & "ResetToDefault", ex, False)
        End Try
        Return ErrMsg

    End Function

End Class
