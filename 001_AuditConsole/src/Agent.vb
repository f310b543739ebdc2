Imports System.IO
Imports CommonRoutines
''' <summary>
''' Holds every agent setting in fixed-size byte blocks (AudPref, Dat4, Dat5 and a 10-byte trailer),
''' plus questionnaire fields and variable-length strings. The properties below read and write those
''' blocks in place. The blocks only become file content when WriteConfig appends them to a copy of
''' the master executable, and ReadConfig fills them from such a copy. The byte offsets used inside
''' each nested class are the file format, so moving one changes what existing configured files
''' mean.
''' </summary>
Public Class Agent
    ''' <summary>
    ''' Prefix for every Trace message. The nested classes use it too, so their trace lines also
    ''' start with "Agent.".
    ''' </summary>
    Private Const cMyClass As String = "Agent."
    ''' <summary>
    ''' Bit flags for a questionnaire field's Options value. They are distinct powers of two and can
    ''' be combined with Or; for example, FieldRequired Or FieldPickOnly gives &amp;HA.
    ''' </summary>
    Public Const FieldReadOnly As Integer = &H1
    Public Const FieldRequired As Integer = &H2
    Public Const FieldAutoDrop As Integer = &H4
    Public Const FieldPickOnly As Integer = &H8

    ''' <summary>
    ''' One instance of each layout block. These objects own the bytes that WriteConfig emits and
    ''' ReadConfig overwrites, and every public property below forwards to one of them.
    ''' </summary>
    Private ExeBuffer As New ExeBuffer_t
    Private AudPref As New AudPref_t
    Private Fhdr As New Fhdr_t
    Private Dat4 As New Dat4_t
    Private Dat5 As New Dat5_t
    Private RemoteAuditKeys As New RemoteAuditKeys_t

    ''' <summary>
    ''' Keys queued through RemoteAuditKey. They stay here until WriteConfig copies them into
    ''' RemoteAuditKeys through LoadRemoteAuditKeys. ReadConfig fills RemoteAuditKeys directly and
    ''' leaves this list untouched.
    ''' </summary>
    Private m_RemoteAuditKeys As New ArrayList

    ''' <summary>
    ''' Stored as a Short in AudPref, so the member order is the stored value: Always is 0 and
    ''' EveryNDays is 4.
    ''' </summary>
    Enum AuditFrequency
        Always
        OnceOnly
        Daily
        Weekly
        EveryNDays
    End Enum

    ''' <summary>
    ''' Written as a 32-bit value at Dat4 offset 19. Only 1 and 3 are defined, and the Dat4 getter
    ''' turns any other stored value into 0.
    ''' </summary>
    Enum AuditLevels
        Standard = 1
        Full = 3
    End Enum

    ''' <summary>
    ''' Read from AudPref offset 4590. A new Agent reports 5 and a loaded Agent reports what the
    ''' file held. WriteConfig and ReadConfig only handle the Dat5 block when this is at least 5.
    ''' </summary>
    ReadOnly Property Generation() As Short
        Get
            Return AudPref.Generation
        End Get
    End Property

    ''' <summary>
    ''' Backed by AudPref offset 4580. Setting writes a 16-bit -1 or 0 there, while reading looks
    ''' only at the single byte at 4580 and treats any non-zero value as True.
    ''' </summary>
    Property EnableQuestionnaire() As Boolean
        Get
            Return AudPref.EnableQuestionnaire
        End Get
        Set(ByVal Value As Boolean)
            AudPref.EnableQuestionnaire = Value
        End Set
    End Property

#Region "User Data Fields"

    ''' <summary>
    ''' Flat copy of one questionnaire field, as handed out by Questionnaire. MaxLen is declared
    ''' here but Questionnaire never assigns it, so callers always see 0 in it.
    ''' </summary>
    Class QuestionItems
        Public Id As Integer
        Public Options As Integer
        Public Page, Slot, MaxLen As Short
        Public FieldName As String
        Public HelpString As String
        Public Itemlist As Collection
    End Class

    ''' <summary>
    ''' The Collection object is shared with Fhdr, not copied. Adding to the returned collection
    ''' therefore changes the headings that WriteConfig writes.
    ''' </summary>
    Property PageHeadings() As Collection
        Get
            Return Fhdr.PageHeadings
        End Get
        Set(ByVal Value As Collection)
            Fhdr.PageHeadings = Value
        End Set
    End Property

    ''' <summary>
    ''' Flag byte 667 of Dat5. The path it governs sits in the 250-byte slot at offset 668, directly
    ''' after it.
    ''' </summary>
    Property UseUserIniPath() As Boolean
        Get
            Return Dat5.UseUserIniPath
        End Get
        Set(ByVal Value As Boolean)
            Dat5.UseUserIniPath = Value
        End Set
    End Property

    Property UserIniPath() As String
        Get
            Return Dat5.UserIniPath
        End Get
        Set(ByVal Value As String)
            Dat5.UserIniPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Each Gather property maps to one flag byte in Dat4 at offsets 0 to 18, not in declaration
    ''' order. True is written as 1, and any non-zero byte reads back as True.
    ''' </summary>
    Property GatherDescription() As Boolean
        Get
            Return Dat4.GatherDescription
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherDescription = Value
        End Set
    End Property

    Property GatherEXEType() As Boolean
        Get
            Return Dat4.GatherEXEType
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherEXEType = Value
        End Set
    End Property

    Property GatherCreateTime() As Boolean
        Get
            Return Dat4.GatherCreateTime
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherCreateTime = Value
        End Set
    End Property

    Property GatherLastAccessTime() As Boolean
        Get
            Return Dat4.GatherLastAccessTime
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherLastAccessTime = Value
        End Set
    End Property

    Property GatherLastWriteTime() As Boolean
        Get
            Return Dat4.GatherLastWriteTime
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherLastWriteTime = Value
        End Set
    End Property

    Property GatherCodePage() As Boolean
        Get
            Return Dat4.GatherCodePage
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherCodePage = Value
        End Set
    End Property

    Property GatherLanguageID() As Boolean
        Get
            Return Dat4.GatherLanguageID
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherLanguageID = Value
        End Set
    End Property

    Property GatherProductName() As Boolean
        Get
            Return Dat4.GatherProductName
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherProductName = Value
        End Set
    End Property

    Property GatherProductVersion() As Boolean
        Get
            Return Dat4.GatherProductVersion
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherProductVersion = Value
        End Set
    End Property

    Property GatherOriginalFileName() As Boolean
        Get
            Return Dat4.GatherOriginalFileName
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherOriginalFileName = Value
        End Set
    End Property

    Property GatherInternalName() As Boolean
        Get
            Return Dat4.GatherInternalName
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherInternalName = Value
        End Set
    End Property

    Property GatherCompanyName() As Boolean
        Get
            Return Dat4.GatherCompanyName
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherCompanyName = Value
        End Set
    End Property

    Property GatherFileVersion() As Boolean
        Get
            Return Dat4.GatherFileVersion
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherFileVersion = Value
        End Set
    End Property

    Property GatherMagic() As Boolean
        Get
            Return Dat4.GatherMagic
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherMagic = Value
        End Set
    End Property

    Property GatherFileSize() As Boolean
        Get
            Return Dat4.GatherFileSize
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherFileSize = Value
        End Set
    End Property

    Property GatherFilePath() As Boolean
        Get
            Return Dat4.GatherFilePath
        End Get
        Set(ByVal Value As Boolean)
            Dat4.GatherFilePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a 32-bit integer at Dat5 offset 0. The members start at 1, so a zeroed Dat5 block,
    ''' as in a new Agent or one loaded from a generation below 5, reads as 0, which is no member.
    ''' </summary>
    Enum IDType
        UseNodeAddress = 1
        UseNodeAndSegmentAddress = 2
        UniqueNumber = 3
        UseComputerName = 4
    End Enum

    ''' <summary>
    ''' The getter casts the raw integer without a range check, so whatever number is stored comes
    ''' back, whether it is a defined member or not.
    ''' </summary>
    Property DefaultIDType() As IDType
        Get
            Return CType(Dat5.DefaultIDType, IDType)
        End Get
        Set(ByVal Value As IDType)
            Dat5.DefaultIDType = Value
        End Set
    End Property

    ''' <summary>
    ''' Raw 32-bit value at Dat5 offset 658, with no range applied. RetryAttempts sits right after
    ''' it at 662.
    ''' </summary>
    Property RetryTimeout() As Integer
        Get
            Return Dat5.RetryTimeout

        End Get
        Set(ByVal value As Integer)
            Dat5.RetryTimeout = value
        End Set
    End Property

    Property RetryAttempts() As Integer
        Get
            Return Dat5.RetryAttempts

        End Get
        Set(ByVal value As Integer)
            Dat5.RetryAttempts = value
        End Set
    End Property

    ''' <summary>
    ''' Flag byte 918 of Dat5. The two detection flags follow it at 919 and 920.
    ''' </summary>
    Property MultiFiles() As Boolean
        Get
            Return Dat5.MultiFiles

        End Get
        Set(ByVal value As Boolean)
            Dat5.MultiFiles = value
        End Set
    End Property


    ''' <summary>
    ''' Dat4 byte 12 is also written by the AuditMessage setter, which sets it to 1 for a non-empty
    ''' message and 0 for an empty one. Whichever of the two properties is set last decides the
    ''' stored flag.
    ''' </summary>
    Property EnableAuditMessage() As Boolean
        Get
            Return Dat4.EnableAuditMessage
        End Get
        Set(ByVal Value As Boolean)
            Dat4.EnableAuditMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Dates are kept as text in two adjacent 10-byte slots in Dat4, start at 6143 and end at 6153.
    ''' No date parsing or format check happens here.
    ''' </summary>
    Property AuditEndDate() As String
        Get
            Return Dat4.AuditEndDate
        End Get
        Set(ByVal Value As String)
            Dat4.AuditEndDate = Value
        End Set
    End Property

    Property AuditStartDate() As String
        Get
            Return Dat4.AuditStartDate
        End Get
        Set(ByVal Value As String)
            Dat4.AuditStartDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Soft is stored at AudPref 4556 and Hard at 4532. The getter casts back without a check, so a
    ''' stored value outside 0 to 4 returns an unnamed AuditFrequency value.
    ''' </summary>
    Property SoftFrequency() As AuditFrequency
        Get
            Return CType(AudPref.SoftFrequency, AuditFrequency)
        End Get
        Set(ByVal Value As AuditFrequency)
            AudPref.SoftFrequency = CShort(Value)
        End Set
    End Property

    Property HardFrequency() As AuditFrequency
        Get
            Return CType(AudPref.HardFrequency, AuditFrequency)
        End Get
        Set(ByVal Value As AuditFrequency)
            AudPref.HardFrequency = CShort(Value)
        End Set
    End Property

    ''' <summary>
    ''' Flag byte 920 of Dat5, while WMIDetection uses byte 919. They are independent, so both can
    ''' be set at once.
    ''' </summary>
    Property NonWMIDectection() As Boolean
        Get
            Return Dat5.NonWMIDection
        End Get

        Set(ByVal value As Boolean)
            Dat5.NonWMIDection = value
        End Set
    End Property

    Property WMIDetection() As Boolean
        Get
            Return Dat5.WMIDection
        End Get
        Set(ByVal value As Boolean)
            Dat5.WMIDection = value
        End Set
    End Property

    ''' <summary>
    ''' Goes through Dat4_t.AuditLevel, which returns 0 for any stored value other than 1 or 3.
    ''' </summary>
    Property AuditLevel() As AuditLevels
        Get
            Return Dat4.AuditLevel
        End Get
        Set(ByVal Value As AuditLevels)
            Dat4.AuditLevel = Value
        End Set
    End Property

    ''' <summary>
    ''' 200-byte slot at Dat5 offset 208. LogFilePath follows in a 250-byte slot at 408, and
    ''' GenerateLog is the flag at byte 6.
    ''' </summary>
    Property ConsoleTitle() As String
        Get
            Return Dat5.ConsoleTitle
        End Get
        Set(ByVal Value As String)
            Dat5.ConsoleTitle = Value
        End Set
    End Property

    Property LogFilePath() As String
        Get
            Return Dat5.LogFilePath
        End Get
        Set(ByVal Value As String)
            Dat5.LogFilePath = Value
        End Set
    End Property

    Property GenerateLog() As Boolean
        Get
            Return Dat5.GenerateLog
        End Get
        Set(ByVal Value As Boolean)
            Dat5.GenerateLog = Value
        End Set
    End Property

    ''' <summary>
    ''' Public face of Dat4.LadFileLocation. Setting it also records Value.Length + 1 at Dat4 offset
    ''' 8211. WriteConfig writes the string after the Dat4 block only when that stored length is
    ''' above 0. An Agent that never set this writes nothing for it, while setting "" stores 1 and
    ''' writes the encoded empty string.
    ''' </summary>
    Property InvFileName() As String
        Get
            Return Dat4.LadFileLocation
        End Get
        Set(ByVal Value As String)
            Dat4.LadFileLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' A comma-separated list. The Dat4 setter stores its length plus one and the number of entries
    ''' counted by CountArgs, and ReadConfig passes that count back to LoadArgs. RegKeys and
    ''' ExcludedFiles follow the same rule.
    ''' </summary>
    Property FileExtentions() As String
        Get
            Return Dat4.FileExtentions
        End Get
        Set(ByVal Value As String)
            Dat4.FileExtentions = Value
        End Set
    End Property

    Property RegKeys() As String
        Get
            Return Dat4.RegKeys
        End Get
        Set(ByVal Value As String)
            Dat4.RegKeys = Value
        End Set
    End Property

    Property ExcludedFiles() As String
        Get
            Return Dat4.ExcludedFiles
        End Get
        Set(ByVal Value As String)
            Dat4.ExcludedFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also rewrites the EnableAuditMessage flag, as described above.
    ''' </summary>
    Property AuditMessage() As String
        Get
            Return Dat4.AuditMessage
        End Get
        Set(ByVal Value As String)
            Dat4.AuditMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so agent(i) means TrackFile(i). There are eight 255-byte slots, indexes 0
    ''' to 7, starting at Dat4 offset 23. An out-of-range index reads "Index Error", and writes to
    ''' it are dropped.
    ''' </summary>
    Default Property TrackFile(ByVal Index As Integer) As String
        Get
            Return Dat4.TrackFile(Index)
        End Get
        Set(ByVal Value As String)
            Dat4.TrackFile(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Count stored at AudPref offset 34 and capped at 8 on set to match the eight slots. Nothing
    ''' here ties the count to which slots actually hold text.
    ''' </summary>
    Property NumTrackedFiles() As Short
        Get
            Return AudPref.NumTrackedFiles
        End Get
        Set(ByVal Value As Short)
            AudPref.NumTrackedFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' The slots start at Dat4 offset 4103. CaptureFileType and CaptureFileLocation for the same
    ''' index live in AudPref, so one captured file is spread across two blocks that share an index.
    ''' </summary>
    Property CaptureFile(ByVal Index As Integer) As String
        Get
            Return Dat4.CaptureFile(Index)
        End Get
        Set(ByVal Value As String)
            Dat4.CaptureFile(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Count stored at AudPref offset 32 and capped at 8, like NumTrackedFiles.
    ''' </summary>
    Property NumCapturedFiles() As Short
        Get
            Return AudPref.NumCapturedFiles
        End Get
        Set(ByVal Value As Short)
            AudPref.NumCapturedFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' Bit values stored as a Short per index at AudPref offset 420 + 2 × Index.
    ''' </summary>
    Enum FileCaptureTypes
        Root = &H10
        Path = &H20
        Location = &H40
    End Enum

    Property CaptureFileType(ByVal Index As Integer) As FileCaptureTypes
        Get
            Return CType(AudPref.CaptureFileType(Index), FileCaptureTypes)
        End Get
        Set(ByVal Value As FileCaptureTypes)
            AudPref.CaptureFileType(Index) = CShort(Value)
        End Set
    End Property

    ''' <summary>
    ''' 256-byte slots in AudPref, unlike the 255-byte slots that CaptureFile uses in Dat4.
    ''' </summary>
    Property CaptureFileLocation(ByVal Index As Integer) As String
        Get
            Return AudPref.CaptureFileLocation(Index)
        End Get
        Set(ByVal Value As String)
            AudPref.CaptureFileLocation(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' 20-byte slot at Dat5 offset 921. Password occupies the next 20 bytes, at 941.
    ''' </summary>
    Property LoginName() As String
        Get
            Return Dat5.LoginName
        End Get
        Set(ByVal Value As String)
            Dat5.LoginName = Value
        End Set
    End Property

    Property Password() As String
        Get
            Return Dat5.Password
        End Get
        Set(ByVal Value As String)
            Dat5.Password = Value
        End Set
    End Property

    ''' <summary>
    ''' Raw byte at Dat5 offset 961, so 0 to 255. SWEveryNDays is the next byte, at 962.
    ''' </summary>
    Property HWEveryNdays() As Byte
        Get
            Return Dat5.HWEveryNdays
        End Get
        Set(ByVal Value As Byte)
            Dat5.HWEveryNdays = Value
        End Set
    End Property

    Property SWEveryNDays() As Byte
        Get
            Return Dat5.SWEveryNdays
        End Get
        Set(ByVal Value As Byte)
            Dat5.SWEveryNdays = Value
        End Set
    End Property

    ''' <summary>
    ''' Flag byte 963 of Dat5, immediately before the 32-bit RemoteRegKeysLength at 964.
    ''' </summary>
    Property ActivateAssetIDReset() As Boolean
        Get
            Return Dat5.ActivateAssetIDReset
        End Get
        Set(ByVal Value As Boolean)
            Dat5.ActivateAssetIDReset = Value
        End Set
    End Property

    ''' <summary>
    ''' Each set appends to the pending list, and duplicates are kept. There is no getter and no way
    ''' to remove a queued key.
    ''' </summary>
    WriteOnly Property RemoteAuditKey() As String
        Set(ByVal Value As String)
            m_RemoteAuditKeys.Add(Value)
        End Set
    End Property

    ''' <summary>
    ''' Moves the queued keys into RemoteAuditKeys and returns the byte length of their ';'-joined
    ''' buffer, which WriteConfig stores as Dat5.RemoteRegKeysLength. When
    ''' UserSettings.Agent_CollectRemoteRegKeys is off, it returns 0 without copying, so Dat5
    ''' records 0 and no key bytes follow. For example, keys "A" and "BC" join to "A;BC", and the
    ''' result is the length of that string once encoded.
    ''' </summary>
    Private Function LoadRemoteAuditKeys() As Integer
        Dim s As String

        If Not UserSettings.Agent_CollectRemoteRegKeys Then Return 0

        For Each s In m_RemoteAuditKeys
            RemoteAuditKeys.AddKey(s)
        Next
        m_RemoteAuditKeys.Clear()

        Return RemoteAuditKeys.KeysBuf.Length
    End Function

    ''' <summary>
    ''' Reads from RemoteAuditKeys, meaning keys loaded by ReadConfig or moved there by an earlier
    ''' WriteConfig, not keys only queued through RemoteAuditKey. An index at or past the count
    ''' returns "".
    ''' </summary>
    Public Function GetRemoteAuditKey(ByVal Index As Integer) As String
        Return RemoteAuditKeys.GetKey(Index)
    End Function
    Public Function RemoteAuditKeysCount() As Integer
        Return RemoteAuditKeys.KeysCount
    End Function


#End Region

#Region "User Questionnaire"
    ''' <summary>
    ''' Id and Options arrive as Short and are widened into the field header's 32-bit slots. A
    ''' Nothing item list is replaced by an empty Collection so WriteFieldSettings has a collection
    ''' to enumerate. Fields keep the order in which they were added, and that order is the order in
    ''' the file.
    ''' </summary>
    Function AddQuestionField(ByVal Id As Short, _
                             ByVal Page As Short, _
                             ByVal Slot As Short, _
                             ByVal FieldName As String, _
                             ByVal HelpString As String, _
                             ByVal Options As Short, _
                             ByVal ItemList As Collection) As Boolean

        If ItemList Is Nothing Then ItemList = New Collection

        Return Fhdr.Add(Id, Page, Slot, FieldName, HelpString, Options, ItemList)
    End Function
    ''' <summary>
    ''' Builds a new collection on every call. The QuestionItems objects are new, but each Itemlist
    ''' refers to the same Collection as the stored field, so editing it changes what gets written.
    ''' </summary>
    Public Function Questionnaire() As Collection
        Dim Fld As Fhdr_t.Afld_t
        Dim q As QuestionItems
        Dim Qcol As New Collection

        For Each Fld In Fhdr
            q = New QuestionItems
            q.FieldName = Fld.FieldName
            q.HelpString = Fld.HelpString
            q.Id = Fld.Id
            q.Itemlist = Fld.Itemlist
            q.Options = Fld.Options
            q.Page = Fld.Page
            q.Slot = Fld.Slot
            Qcol.Add(q)
        Next

        Return Qcol
    End Function
#End Region

    ''' <summary>
    ''' Produces a configured agent by copying the master executable and appending, in order:
    ''' AudPref, the questionnaire section, Dat4, the non-empty Dat4 strings, and Dat5 with the
    ''' remote keys when the generation is 5 or more. The 10-byte trailer comes last.
    ''' </summary>
    Function WriteConfig(ByVal MasterFileName As String, _
                         ByVal DestFileName As String, _
                         ByVal OverWrite As Boolean) As Boolean

        Dim Fs As FileStream

        Const strMethod As String = "WriteConfig"

        ' Becomes True only after the trailer is written. Any failure is traced and rethrown, so
        ' callers see the exception rather than a False result.
        WriteConfig = False

        Fs = Nothing

        Try
            Trace.WriteLine(cMyClass & strMethod & " '" & MasterFileName & "' '" & DestFileName & "' " & OverWrite.ToString)

            ' With OverWrite False, an existing DestFileName makes File.Copy throw before anything
            ' else is written.
            File.Copy(MasterFileName, DestFileName, OverWrite)

            ' OpenWrite leaves the position at 0. The Seek to the end below both moves past the
            ' copied executable and returns its length.
            Fs = File.OpenWrite(DestFileName)

            ' Where the settings begin, recorded in the trailer so ReadConfig can jump straight
            ' there. For example, a 90,112-byte master gives an OriginalSize of 90112, and AudPref
            ' starts at that offset.
            ExeBuffer.OriginalSize = CInt(Fs.Seek(0, SeekOrigin.End))
            ' ReadConfig refuses any file whose trailer does not decode to this same
            ' five-character text.
            ExeBuffer.Signature = "EB1.0"
            Trace.WriteLine(cMyClass & strMethod & " Write AudPref " & AudPref.m_AudPref.Length)
            ' ReadConfig reads the blocks back in exactly this order, with no markers between
            ' them. Any block added, removed or resized must change in both methods at the same
            ' point.
            Fs.Write(AudPref.m_AudPref, 0, AudPref.m_AudPref.Length)
            Fhdr.WriteConfig(Fs)


            Trace.WriteLine(cMyClass & strMethod & " Write Dat4 " & Dat4.m_Dat4_t.Length)

            Fs.Write(Dat4.m_Dat4_t, 0, Dat4.m_Dat4_t.Length)

            ' Each string is written only when its stored length field is above zero, and the
            ' reader sizes its read from that same field. The byte count from StringToByte must
            ' therefore equal the Value.Length + 1 recorded by the Dat4 setter, or every later
            ' block is read from the wrong offset.
            If Dat4.LadFileNameLength > 0 Then
                Trace.WriteLine(cMyClass & strMethod & " Lad file location '" & Dat4.LadFileLocation & "'")
                Dim buf() As Byte = AgentUtils.StringToByte(Dat4.LadFileLocation)
                Trace.WriteLine(cMyClass & strMethod & " Write Dat4.LadFileLocation " & buf.Length)
                Fs.Write(buf, 0, buf.Length)
            End If
            ' The list strings are written as single encoded strings; their entry counts travel
            ' inside the Dat4 block.
            If Dat4.FileExtentionLength > 0 Then
                Trace.WriteLine(cMyClass & strMethod & " File Extentions ->" & Dat4.FileExtentions & "<-")
                Dim buf() As Byte = AgentUtils.StringToByte(Dat4.FileExtentions)
                Trace.WriteLine(cMyClass & strMethod & " Write Dat4.FileExtentions " & buf.Length)
                Fs.Write(buf, 0, buf.Length)
            End If

            If Dat4.RegKeysLength > 0 Then
                Trace.WriteLine(cMyClass & strMethod & " Reg Keys ->" & Dat4.RegKeys & "<-")
                Dim buf() As Byte = AgentUtils.StringToByte(Dat4.RegKeys)
                Trace.WriteLine(cMyClass & strMethod & " Write Dat4.RegKeys " & buf.Length)
                Fs.Write(buf, 0, buf.Length)
            End If

            If Dat4.ExcludedFilesLength > 0 Then
                Trace.WriteLine(cMyClass & strMethod & " Excluded Files ->" & Dat4.ExcludedFiles & "<-")
                Dim buf() As Byte = AgentUtils.StringToByte(Dat4.ExcludedFiles)
                Trace.WriteLine(cMyClass & strMethod & " Write Dat4.ExcludedFiles " & buf.Length)
                Fs.Write(buf, 0, buf.Length)
            End If

            If Dat4.AuditMessageLength > 0 Then
                Trace.WriteLine(cMyClass & strMethod & " Audit Message '" & Dat4.AuditMessage & "'")
                Dim buf() As Byte = AgentUtils.StringToByte(Dat4.AuditMessage)
                Trace.WriteLine(cMyClass & strMethod & " Write Dat4.AuditMessage " & buf.Length)
                Fs.Write(buf, 0, buf.Length)
            End If

            ' The same generation test guards the matching read. An Agent loaded from an older
            ' file keeps that older generation, so writing it again omits Dat5 and the remote
            ' keys.
            If AudPref.Generation >= 5 Then
                ' Recomputed on every write so that the length stored in Dat5, which is written
                ' next, matches the key bytes that follow it.
                Dat5.RemoteRegKeysLength = LoadRemoteAuditKeys()

                Trace.WriteLine(cMyClass & strMethod & " Write Dat5 " & Dat5.m_Dat5_t.Length)

                Fs.Write(Dat5.m_Dat5_t, 0, Dat5.m_Dat5_t.Length)
                Trace.WriteLine(cMyClass & strMethod & " Write Remote Audit Keys " & Dat5.RemoteRegKeysLength)

                If Dat5.RemoteRegKeysLength > 0 Then
                    ' Calls KeysBuf again and writes exactly the recorded number of bytes from it.
                    Fs.Write(RemoteAuditKeys.KeysBuf, 0, Dat5.RemoteRegKeysLength)
                End If

            End If


            Trace.WriteLine(cMyClass & strMethod & " Write ExeBuffer " & ExeBuffer.m_ExeBuffer.Length)
            ' Written last so the trailer always sits in the final 10 bytes, the only place
            ' ReadConfig looks for it.
            Fs.Write(ExeBuffer.m_ExeBuffer, 0, ExeBuffer.m_ExeBuffer.Length)

            WriteConfig = True

        Catch ex As Exception
            Trace.WriteLine(cMyClass & strMethod & " Err " & ex.Message)
            Throw
        Finally
            ' Runs on success and on a rethrown failure. After an error, a partly written
            ' destination file stays on disk.
            If Fs IsNot Nothing Then Fs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reverses WriteConfig: reads the trailer from the last 10 bytes, checks the signature, seeks
    ''' to OriginalSize, then reads the blocks in write order. It returns False without throwing on
    ''' a bad signature, a failed questionnaire read or any exception. Blocks read before the
    ''' failure keep their new contents, so the Agent can end up partly loaded.
    ''' </summary>
    Function ReadConfig(ByVal FileName As String) As Boolean
        ReadConfig = False
        Dim Fs As FileStream = Nothing
        Try
            Fs = File.OpenRead(FileName)
            Dim lFilePosition As Long
            ' A file shorter than the trailer makes this seek target negative. The resulting
            ' exception is caught below and the function returns False.
            lFilePosition = Fs.Seek(Fs.Length - ExeBuffer.m_ExeBuffer.Length, SeekOrigin.Begin)
            lFilePosition = Fs.Read(ExeBuffer.m_ExeBuffer, 0, ExeBuffer.m_ExeBuffer.Length)

            ' A file with nothing appended fails here unless its last bytes happen to match. The
            ' function exits with ReadConfig still False.
            If ExeBuffer.Signature <> "EB1.0" Then
                Trace.WriteLine(cMyClass & "ReadConfig Signature not valid")
                Exit Function
            End If

            lFilePosition = Fs.Seek(ExeBuffer.OriginalSize, SeekOrigin.Begin)
            lFilePosition = Fs.Read(AudPref.m_AudPref, 0, AudPref.m_AudPref.Length)
            Trace.WriteLine(cMyClass & "ReadConfig Configuration is version " & AudPref.Generation)

            ' Reads the section header, the headings and every field from the current position.
            ' The stream is left just past the last field, where the Dat4 block begins.
            If Fhdr.ReadConfig(Fs) = False Then Trace.WriteLine(cMyClass & "ReadConfig failed to read fhdr!") : Exit Function

            Fs.Read(Dat4.m_Dat4_t, 0, Dat4.m_Dat4_t.Length)

            ' The lengths come from the Dat4 block just read. Assigning the decoded strings
            ' through the Dat4 setters then rewrites the length and count fields from those
            ' strings.
            If Dat4.LadFileNameLength > 0 Then
                Dim buf(Dat4.LadFileNameLength - 1) As Byte
                lFilePosition = Fs.Read(buf, 0, Dat4.LadFileNameLength)
                Dat4.LadFileLocation = AgentUtils.ByteToString(buf, 0, buf.Length)
            End If

            If Dat4.FileExtentionLength > 0 Then
                Dim buf(Dat4.FileExtentionLength - 1) As Byte
                lFilePosition = Fs.Read(buf, 0, Dat4.FileExtentionLength)
                ' LoadArgs receives the entry count that CountArgs stored at write time.
                Dat4.FileExtentions = AgentUtils.LoadArgs(buf, 0, buf.Length, Dat4.FileExtentionQty)
            End If

            If Dat4.RegKeysLength > 0 Then
                Dim buf(Dat4.RegKeysLength - 1) As Byte
                lFilePosition = Fs.Read(buf, 0, Dat4.RegKeysLength)
                Dat4.RegKeys = AgentUtils.LoadArgs(buf, 0, buf.Length, Dat4.RegKeysQty)
            End If

            If Dat4.ExcludedFilesLength > 0 Then
                Dim buf(Dat4.ExcludedFilesLength - 1) As Byte
                lFilePosition = Fs.Read(buf, 0, Dat4.ExcludedFilesLength)
                Dat4.ExcludedFiles = AgentUtils.LoadArgs(buf, 0, buf.Length, Dat4.ExcludedFilesQty)
            End If

            If Dat4.AuditMessageLength > 0 Then
                Dim buf(Dat4.AuditMessageLength - 1) As Byte
                lFilePosition = Fs.Read(buf, 0, Dat4.AuditMessageLength)
                Dat4.AuditMessage = AgentUtils.ByteToString(buf, 0, buf.Length)
            End If

            ' Skipped for files below generation 5, in which case Dat5 keeps its current contents,
            ' all zero for a new Agent.
            If AudPref.Generation >= 5 Then
                Fs.Read(Dat5.m_Dat5_t, 0, Dat5.m_Dat5_t.Length)

                ' The buffer is declared with upper bound RemoteRegKeysLength, one byte more than
                ' is read into it. With a length of 0 it holds a single byte, and the KeysBuf
                ' setter ignores buffers of one byte or less, so the existing key list stays as it
                ' was.
                Dim buf(Dat5.RemoteRegKeysLength) As Byte
                If Dat5.RemoteRegKeysLength > 0 Then
                    Fs.Read(buf, 0, Dat5.RemoteRegKeysLength)
                End If

                RemoteAuditKeys.KeysBuf = buf
            End If

            ReadConfig = True

        Catch ex As Exception
            ' Every exception in this method, not only a failed open, is traced with this text and
            ' leads to a False result.
            Trace.WriteLine(cMyClass & "ReadConfig OpenRead failed " & ex.Message)

        Finally
            If Fs IsNot Nothing Then Fs.Close()
        End Try
    End Function

#Region "ExeBuffer"
    ''' <summary>
    ''' The 10-byte trailer at the very end of a configured file: the 32-bit original executable
    ''' size at bytes 0 to 3, then a 6-byte signature at bytes 4 to 9.
    ''' </summary>
    Private Class ExeBuffer_t
        Public m_ExeBuffer(9) As Byte

        Property OriginalSize() As Integer
            Get
                Return AgentUtils.BytesToInt32(m_ExeBuffer, 0)
            End Get
            Set(ByVal Value As Integer)
                AgentUtils.Int32ToBytes(Value, m_ExeBuffer, 0)
            End Set
        End Property

        Property Signature() As String
            Get
                ' Copies all six signature bytes but decodes only the first five, which covers the
                ' five characters of "EB1.0". The sixth byte takes no part in the comparison.
                Dim buf(5) As Byte
                Array.Copy(m_ExeBuffer, 4, buf, 0, 6)
                Return EightBitsEncoding.GetStringFromBytes(buf, 0, 5, False)
            End Get
            Set(ByVal Value As String)
                ' Array.Copy takes exactly six bytes, so the encoded signature must yield at least
                ' six bytes or this throws.
                Dim buf() As Byte = AgentUtils.StringToByte(Value)
                Array.Copy(buf, 0, m_ExeBuffer, 4, 6)
            End Set
        End Property
    End Class
#End Region

#Region "AudPref"
    ''' <summary>
    ''' 4804-byte block written first after the executable. The only bytes given meaning here are at
    ''' offsets 32, 34, 420 to 435, 436 to 2483, 4532, 4556, 4580 and 4590. Every other byte stays
    ''' zero on a new Agent, or keeps its value from a loaded file, and is written back unchanged.
    ''' </summary>
    Private Class AudPref_t
        ''' <summary>
        ''' Assigned to Generation by the constructor, so a new Agent writes generation 5 and
        ''' includes the Dat5 block.
        ''' </summary>
        Const FileVersion As Short = 5
        Public m_AudPref(4803) As Byte

        Property EnableQuestionnaire() As Boolean
            Get
                Return Me.m_AudPref(4580) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    AgentUtils.Int16ToBytes(-1, Me.m_AudPref, 4580)
                Else
                    AgentUtils.Int16ToBytes(0, Me.m_AudPref, 4580)
                End If
            End Set
        End Property
        Property NumTrackedFiles() As Short
            Get
                Return AgentUtils.BytesToInt16(m_AudPref, 34)
            End Get
            Set(ByVal Value As Short)
                ' Only the upper bound is enforced, so a negative count is stored as given.
                If Value > 8 Then Value = 8
                AgentUtils.Int16ToBytes(Value, m_AudPref, 34)
            End Set
        End Property

        Property NumCapturedFiles() As Short
            Get
                Return AgentUtils.BytesToInt16(m_AudPref, 32)
            End Get
            Set(ByVal Value As Short)
                If Value > 8 Then Value = 8
                AgentUtils.Int16ToBytes(Value, m_AudPref, 32)
            End Set
        End Property

        Default Property CaptureFileType(ByVal Index As Integer) As Short
            Get
                If Index < 0 Or Index > 7 Then Return 0
                ' Two bytes per index; for example, index 3 uses offset 420 + 6 = 426.
                Return AgentUtils.BytesToInt16(m_AudPref, 420 + (Index * 2))
            End Get
            Set(ByVal Value As Short)
                If Index < 0 Or Index > 7 Then Exit Property
                AgentUtils.Int16ToBytes(Value, m_AudPref, 420 + (Index * 2))
            End Set
        End Property

        Property CaptureFileLocation(ByVal Index As Integer) As String
            Get
                If Index < 0 Or Index > 7 Then Return "Index Error"
                ' 256 bytes per slot; for example, index 2 starts at 436 + 512 = 948 and runs to
                ' 1203.
                Return AgentUtils.ByteToString(m_AudPref, 436 + (Index * 256), 256)
            End Get
            Set(ByVal Value As String)
                If Index < 0 Or Index > 7 Then Exit Property
                AgentUtils.CopyStringToBytes(Value, m_AudPref, 436 + (Index * 256), 256, True)
            End Set
        End Property

        Property SoftFrequency() As Short
            Get
                Return AgentUtils.BytesToInt16(m_AudPref, 4556)
            End Get
            Set(ByVal Value As Short)
                AgentUtils.Int16ToBytes(Value, m_AudPref, 4556)
            End Set
        End Property


        Property HardFrequency() As Short
            Get
                Return AgentUtils.BytesToInt16(m_AudPref, 4532)
            End Get
            Set(ByVal Value As Short)
                AgentUtils.Int16ToBytes(Value, m_AudPref, 4532)
            End Set
        End Property

        Property Generation() As Short
            Get
                Return AgentUtils.BytesToInt16(m_AudPref, 4590)
            End Get
            Set(ByVal Value As Short)
                AgentUtils.Int16ToBytes(Value, m_AudPref, 4590)
            End Set
        End Property
        Sub New()
            Generation = FileVersion
        End Sub
    End Class
#End Region

#Region "Fhdr"
    ''' <summary>
    ''' The questionnaire section: a 4-byte header (heading byte count, then field count), the
    ''' null-separated heading buffer, then each field's header followed by its string buffer. As a
    ''' CollectionBase, List holds the Afld_t objects, which is why For Each over an Fhdr yields
    ''' fields.
    ''' </summary>
    Private Class Fhdr_t
        Inherits System.Collections.CollectionBase
        Private m_Fhdr_t(3) As Byte

        Private m_PageHeadings As New Collection

        Property PageHeadings() As Collection
            Get
                Return m_PageHeadings
            End Get
            Set(ByVal Value As Collection)
                m_PageHeadings = Value
            End Set
        End Property

        Private Property HeadingBuffSize() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Fhdr_t, 0)
            End Get
            Set(ByVal Value As Short)
                AgentUtils.Int16ToBytes(Value, m_Fhdr_t, 0)
            End Set
        End Property

        Private Property NumFields() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Fhdr_t, 2)
            End Get
            Set(ByVal Value As Short)
                AgentUtils.Int16ToBytes(Value, m_Fhdr_t, 2)
            End Set
        End Property

        Sub New()
            HeadingBuffSize = 0
            NumFields = 0
        End Sub


        ''' <summary>
        ''' Clears the field list and the page headings before reading.
        ''' </summary>
        Function ReadConfig(ByRef fsIn As FileStream) As Boolean

            ReadConfig = False

            Try
                List.Clear()
                m_PageHeadings.Clear()

                Dim lBytesRead As Long
                lBytesRead = fsIn.Read(m_Fhdr_t, 0, m_Fhdr_t.Length)


                ' A short read of the 4-byte header ends with False, which makes Agent.ReadConfig
                ' stop.
                If lBytesRead <> m_Fhdr_t.Length Then
                    Trace.WriteLine(cMyClass & "ReadConfig failed to read header " & lBytesRead)
                    Exit Function
                End If


                Dim Strs() As String
                If HeadingBuffSize > 0 Then
                    Dim buf(HeadingBuffSize - 1) As Byte
                    lBytesRead = fsIn.Read(buf, 0, HeadingBuffSize)
                    If lBytesRead <> HeadingBuffSize Then
                        Trace.WriteLine(cMyClass & "ReadConfig failed to read header " & lBytesRead)
                        Exit Function
                    End If

                    ' The last byte of the buffer is left out of the decode. Splitting on nulls
                    ' and skipping empty pieces means the separators and padding never turn into
                    ' headings.
                    Dim s As String = EightBitsEncoding.GetStringFromBytes(buf, 0, buf.Length - 1, False)

                    Strs = s.Split(New Char() {ControlChars.NullChar})

                    Dim x As Integer = 0
                    Dim Str As String
                    For Each Str In Strs
                        If Str.Length > 0 Then
                            m_PageHeadings.Add(Str)
                            x += 1
                        End If
                    Next
                End If

                ' The field count from the header alone decides how many fields ReadFields
                ' consumes.
                If NumFields > 0 Then
                    If ReadFields(fsIn) = False Then
                        Trace.WriteLine(cMyClass & "ReadConfig failed to read fields")
                        Exit Function
                    End If
                End If

                ReadConfig = True
            Catch ex As Exception
                Trace.WriteLine(cMyClass & "ReadConfig " & ex.Message)
            End Try

        End Function


        ''' <summary>
        ''' Both header counts are recomputed from the current headings and fields right before the
        ''' header is written. Errors are traced and return False rather than propagating.
        ''' </summary>
        Function WriteConfig(ByRef fsOut As FileStream) As Boolean
            WriteConfig = False
            Try
                Dim buf() As Byte
                Dim i As Integer
                Dim Str As String
                Dim s As String = ""
                For Each Str In m_PageHeadings
                    s = s & Str & ControlChars.NullChar
                Next

                ' Appends as many nulls as s.Length Mod 4. For example, "Asset" and "Dept" give
                ' "Asset\0Dept\0", 11 characters; 11 Mod 4 = 3, so three nulls make 14. The loop
                ' bound is evaluated once, so the appends do not change the count. With no
                ' headings, s is "" and nothing follows the header.
                For i = s.Length Mod 4 To 1 Step -1
                    s = s & ControlChars.NullChar
                Next

                buf = EightBitsEncoding.GetBytesFromString(s)

                ' HeadingBuffSize is a Short, so a heading buffer of 32768 bytes or more
                ' overflows. The exception is caught below and WriteConfig returns False.
                HeadingBuffSize = buf.Length

                NumFields = Me.List.Count

                fsOut.Write(m_Fhdr_t, 0, m_Fhdr_t.Length)

                If buf.Length > 0 Then
                    fsOut.Write(buf, 0, buf.Length)
                End If


                If Me.List.Count > 0 Then WriteFields(fsOut)

                WriteConfig = True
            Catch ex As Exception
                Trace.WriteLine(cMyClass & "WriteConfig " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' One questionnaire field. Its header is at least 18 bytes: Id at 0 to 3, Options at 4 to
        ''' 7, Page at 8, Slot at 10, MaxLen at 12 and BuffSize at 16, with bytes 14 to 15 left zero
        ''' here. A string buffer of BuffSize bytes follows the header.
        ''' </summary>
        Class Afld_t
            Private m_Ahdr_t() As Byte
            Private m_FieldName As String
            Private m_HelpString As String
            Private m_ItemList As Collection
            Private m_HeaderSize As Short

            ''' <summary>
            ''' Sizes below 18 are raised to 18. A larger size gives a longer header whose extra
            ''' bytes stay zero. Add and ReadFields both pass 18, so both sides agree on the header
            ''' length.
            ''' </summary>
            Sub New(ByVal PageHeadingSize As Short)
                If PageHeadingSize < 18 Then
                    m_HeaderSize = 18
                Else
                    m_HeaderSize = PageHeadingSize
                End If
                m_Ahdr_t = Array.CreateInstance(GetType(System.Byte), m_HeaderSize)
            End Sub

            ReadOnly Property HeaderSize() As Short
                Get
                    Return m_HeaderSize
                End Get
            End Property

            Property Id() As Integer
                Get
                    Return AgentUtils.BytesToInt32(m_Ahdr_t, 0)
                End Get
                Set(ByVal Value As Integer)
                    AgentUtils.Int32ToBytes(Value, m_Ahdr_t, 0)
                End Set
            End Property

            Property Options() As Integer
                Get
                    Return AgentUtils.BytesToInt32(Me.m_Ahdr_t, 4)
                End Get
                Set(ByVal Value As Integer)
                    AgentUtils.Int32ToBytes(Value, m_Ahdr_t, 4)
                End Set
            End Property

            Property Page() As Short
                Get
                    Return AgentUtils.BytesToInt16(m_Ahdr_t, 8)
                End Get
                Set(ByVal Value As Short)
                    AgentUtils.Int16ToBytes(Value, m_Ahdr_t, 8)
                End Set
            End Property

            Property Slot() As Short
                Get
                    Return AgentUtils.BytesToInt16(m_Ahdr_t, 10)
                End Get
                Set(ByVal Value As Short)
                    AgentUtils.Int16ToBytes(Value, m_Ahdr_t, 10)
                End Set
            End Property

            Property MaxLen() As Short
                Get
                    Return AgentUtils.BytesToInt16(m_Ahdr_t, 12)
                End Get
                Set(ByVal Value As Short)
                    ' Capped at 61 on every set.
                    If Value > 61 Then Value = 61
                    AgentUtils.Int16ToBytes(Value, m_Ahdr_t, 12)
                End Set
            End Property

            ''' <summary>
            ''' Set only by WriteFieldSettings or by reading the header from the file. It tells the
            ''' reader how many string bytes follow the header.
            ''' </summary>
            ReadOnly Property BuffSize() As Short
                Get
                    Return AgentUtils.BytesToInt16(m_Ahdr_t, 16)
                End Get
            End Property

            Property FieldName() As String
                Get
                    Return m_FieldName
                End Get
                Set(ByVal Value As String)
                    m_FieldName = Value
                End Set
            End Property

            Property HelpString() As String
                Get
                    Return m_HelpString
                End Get
                Set(ByVal Value As String)
                    m_HelpString = Value
                End Set
            End Property

            Property Itemlist() As Collection
                Get
                    Return m_ItemList
                End Get
                Set(ByVal Value As Collection)
                    m_ItemList = Value
                End Set
            End Property

            ''' <summary>
            ''' Buffer layout: name, null, help text, null, each non-empty item followed by a
            ''' vertical tab, a final null, then padding. For example, "Dept", "Your dept" and items
            ''' A and B give "Dept\0Your dept\0A\vB\v\0", which is 20 characters; 20 Mod 4 = 0, so
            ''' no padding is added.
            ''' </summary>
            Function WriteFieldSettings(ByRef fsOut As FileStream) As Boolean
                WriteFieldSettings = False
                Try
                    Dim buf() As Byte
                    Dim i As Integer
                    Dim Str As String
                    Dim s As String = m_FieldName & ControlChars.NullChar & m_HelpString & ControlChars.NullChar
                    For Each Str In m_ItemList
                        ' Empty items are skipped here, so they do not survive a write and read.
                        If Str.Length > 0 Then s = s & Str & ControlChars.VerticalTab
                    Next

                    s = s & ControlChars.NullChar

                    ' Same padding rule as the headings: the number of nulls added equals the
                    ' length Mod 4.
                    For i = s.Length Mod 4 To 1 Step -1
                        s = s & ControlChars.NullChar
                    Next

                    buf = EightBitsEncoding.GetBytesFromString(s)

                    ' BuffSize is put into the header before the header is written, so the reader
                    ' knows how many bytes to take next.
                    AgentUtils.Int16ToBytes(CShort(buf.Length), m_Ahdr_t, 16)

                    fsOut.Write(m_Ahdr_t, 0, m_Ahdr_t.Length)
                    fsOut.Write(buf, 0, buf.Length)
                    WriteFieldSettings = True
                Catch ex As Exception
                    Trace.WriteLine(cMyClass & "WriteFieldSettings " & ex.Message)
                End Try
            End Function

            ''' <summary>
            ''' Reads the header, then BuffSize bytes, and splits the text on nulls. Piece 0 is the
            ''' name, piece 1 the help text and piece 2 the item list. Later pieces come from the
            ''' closing null and padding and are ignored.
            ''' </summary>
            Function ReadFieldSettings(ByRef fsIn As FileStream) As Boolean

                Try
                    ReadFieldSettings = False

                    Dim lBytesRead As Long
                    lBytesRead = fsIn.Read(m_Ahdr_t, 0, m_HeaderSize)

                    If lBytesRead <> m_HeaderSize Then
                        Trace.WriteLine(cMyClass & "ReadFieldSettings Failed to read all of Header " & lBytesRead)
                        Exit Function
                    End If


                    ' A BuffSize of 0 gives an empty array and a read of 0 bytes, which passes the
                    ' length check.
                    Dim buf(BuffSize - 1) As Byte
                    lBytesRead = fsIn.Read(buf, 0, BuffSize)

                    If lBytesRead <> BuffSize Then
                        Trace.WriteLine(cMyClass & "ReadFieldSettings Failed to read all of Buffer " & lBytesRead)
                        Exit Function
                    End If

                    Dim FieldItem As String = EightBitsEncoding.GetStringFromBytes(buf, 0, buf.Length, True)
                    Dim Fields() As String
                    Fields = FieldItem.Split(New Char() {ControlChars.NullChar})
                    Dim Field As String

                    Dim X As Integer = 0
                    For Each FieldItem In Fields
                        Select Case X
                            Case 0 : FieldName = FieldItem
                            Case 1 : HelpString = FieldItem
                            Case 2
                                ' Items are split on vertical tab and empty pieces are dropped, so
                                ' "A\vB\v" gives the two items A and B.
                                Dim Itms() As String = FieldItem.Split(New Char() {ControlChars.VerticalTab})
                                m_ItemList = New Collection
                                For Each Field In Itms
                                    If Field.Length > 0 Then
                                        m_ItemList.Add(Field)
                                    End If
                                Next
                        End Select
                        X += 1
                    Next

                    ReadFieldSettings = True
                Catch ex As Exception
                    Trace.WriteLine(cMyClass & "ReadFieldSettings " & ex.Message)
                End Try
            End Function
        End Class

        ''' <summary>
        ''' Every new field gets an 18-byte header and the fixed MaxLen, and is appended to List.
        ''' List order is the write order.
        ''' </summary>
        Function Add(ByVal Id As Short, _
                     ByVal Page As Short, _
                     ByVal Slot As Short, _
                     ByVal FieldName As String, _
                     ByVal HelpString As String, _
                     ByVal Options As Short, _
                     ByVal ItemList As Collection) As Boolean

            Dim AfldT As New Afld_t(18)

            AfldT.Id = Id
            AfldT.Page = Page
            AfldT.Slot = Slot
            AfldT.FieldName = FieldName
            AfldT.HelpString = HelpString
            AfldT.Options = Options
            AfldT.Itemlist = ItemList
            AfldT.MaxLen = 61     'this is correct! C copies the MaxLen to ItemList.MaxLen when saving field 

            List.Add(AfldT)
            Return True

        End Function
        ''' <summary>
        ''' Reads NumFields fields in sequence. Each consumes its own header and buffer, so the
        ''' stream ends up positioned at the next field. It stops with False at the first failure.
        ''' </summary>
        Private Function ReadFields(ByRef fsIn As FileStream) As Boolean

            ReadFields = False

            Try
                Dim x As Integer
                For x = 0 To Me.NumFields - 1
                    Dim AfldT As New Afld_t(18)
                    If AfldT.ReadFieldSettings(fsIn) = False Then
                        Trace.WriteLine(cMyClass & "ReadFields Failed to read field")
                        Exit Function
                    End If
                    List.Add(AfldT)
                Next

                ReadFields = True
            Catch ex As Exception
                Trace.WriteLine(cMyClass & "ReadFields " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Writes the fields in List order and stops at the first one that fails to write.
        ''' </summary>
        Private Function WriteFields(ByRef fsOut As FileStream) As Boolean
            WriteFields = False
            Try
                Dim fld As Afld_t
                For Each fld In Me.List
                    If fld.WriteFieldSettings(fsOut) = False Then
                        Trace.WriteLine(cMyClass & "WriteFields Failed to write field")
                        Exit Function
                    End If
                Next
                WriteFields = True
            Catch ex As Exception
                Trace.WriteLine(cMyClass & "WriteFields " & ex.Message)
            End Try
        End Function
    End Class
#End Region

#Region "Remote Audit Keys"
    ''' <summary>
    ''' Key strings that travel after Dat5. KeysBuf converts between this list and the single
    ''' ';'-separated buffer stored in the file.
    ''' </summary>
    Private Class RemoteAuditKeys_t
        Private m_RemoteAuditKeys_t As New ArrayList

        Public Sub AddKey(ByVal Value As String)
            m_RemoteAuditKeys_t.Add(Value)
        End Sub
        Public Function GetKey(ByVal Value As Integer) As String

            ' An index at or beyond Count returns an empty string instead of throwing.
            If m_RemoteAuditKeys_t.Count > 0 And Value < m_RemoteAuditKeys_t.Count Then
                Return m_RemoteAuditKeys_t.Item(Value).ToString()
            End If

            Return ""
        End Function
        ReadOnly Property KeysCount() As Integer
            Get
                Return m_RemoteAuditKeys_t.Count
            End Get
        End Property

        Property KeysBuf() As Byte()
            Get
                'Convert to byte array
                Dim s As String = ""
                Dim a As String
                Dim b(-1) As Byte

                ' An empty list gives a zero-length array, so LoadRemoteAuditKeys returns 0 and no
                ' key bytes are written.
                If m_RemoteAuditKeys_t.Count = 0 Then
                    Return b
                End If

                For Each a In m_RemoteAuditKeys_t
                    s &= a & ";"
                Next

                ' For example, keys "K1" and "K2" become "K1;K2" before encoding.
                Return AgentUtils.StringToByte(s.TrimEnd(New Char() {";"c}))
            End Get
            Set(ByVal Value As Byte())
                ' Buffers of 0 or 1 byte are ignored. Anything longer replaces the whole list, and
                ' a key that contains ';' comes back as two keys.
                If Value.Length > 1 Then


                    Dim s As String = AgentUtils.ByteToString(Value, 0, Value.Length)

                    Dim a() As String = s.Split(New Char() {";"c})
                    m_RemoteAuditKeys_t.Clear()
                    Dim b As String
                    For Each b In a
                        m_RemoteAuditKeys_t.Add(b)
                    Next b
                End If
            End Set
        End Property

        Sub New()
        End Sub
    End Class
#End Region

#Region "Dat4"
    ''' <summary>
    ''' 8227-byte block. Offsets 0 to 18 hold flag bytes, 19 to 22 the audit level, 23 to 2062 the
    ''' eight track slots, 4103 to 6142 the eight capture slots, and 6143 to 6162 the two dates. The
    ''' variable strings live in private fields; the block holds only their lengths and entry
    ''' counts, at 8211 to 8226.
    ''' </summary>
    Private Class Dat4_t
        Public m_Dat4_t(8226) As Byte
        Private m_LadFileLocation As String = ""
        Private m_FileExtentions As String = ""
        Private m_RegKeys As String = ""
        Private m_ExcludedFiles As String = ""
        Private m_AuditMessage As String = ""

        Property GatherDescription() As Boolean
            Get
                Return Me.m_Dat4_t(13) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(13) = 1
                Else
                    Me.m_Dat4_t(13) = 0
                End If
            End Set
        End Property

        Property GatherEXEType() As Boolean
            Get
                Return Me.m_Dat4_t(14) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(14) = 1
                Else
                    Me.m_Dat4_t(14) = 0
                End If
            End Set
        End Property

        Property GatherCreateTime() As Boolean
            Get
                Return Me.m_Dat4_t(16) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(16) = 1
                Else
                    Me.m_Dat4_t(16) = 0
                End If
            End Set
        End Property

        Property GatherLastAccessTime() As Boolean
            Get
                Return Me.m_Dat4_t(17) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(17) = 1
                Else
                    Me.m_Dat4_t(17) = 0
                End If
            End Set
        End Property

        Property GatherLastWriteTime() As Boolean
            Get
                Return Me.m_Dat4_t(18) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(18) = 1
                Else
                    Me.m_Dat4_t(18) = 0
                End If
            End Set
        End Property

        Property GatherCodePage() As Boolean
            Get
                Return Me.m_Dat4_t(15) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(15) = 1
                Else
                    Me.m_Dat4_t(15) = 0
                End If
            End Set
        End Property

        Property GatherLanguageID() As Boolean
            Get
                Return Me.m_Dat4_t(11) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(11) = 1
                Else
                    Me.m_Dat4_t(11) = 0
                End If
            End Set
        End Property

        Property GatherProductName() As Boolean
            Get
                Return Me.m_Dat4_t(8) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(8) = 1
                Else
                    Me.m_Dat4_t(8) = 0
                End If
            End Set
        End Property

        Property GatherProductVersion() As Boolean
            Get
                Return Me.m_Dat4_t(7) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(7) = 1
                Else
                    Me.m_Dat4_t(7) = 0
                End If
            End Set
        End Property

        Property GatherOriginalFileName() As Boolean
            Get
                Return Me.m_Dat4_t(5) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(5) = 1
                Else
                    Me.m_Dat4_t(5) = 0
                End If
            End Set
        End Property

        Property GatherInternalName() As Boolean
            Get
                Return Me.m_Dat4_t(10) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(10) = 1
                Else
                    Me.m_Dat4_t(10) = 0
                End If
            End Set
        End Property

        Property GatherCompanyName() As Boolean
            Get
                Return Me.m_Dat4_t(9) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(9) = 1
                Else
                    Me.m_Dat4_t(9) = 0
                End If
            End Set
        End Property

        Property GatherFileVersion() As Boolean
            Get
                Return Me.m_Dat4_t(4) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(4) = 1
                Else
                    Me.m_Dat4_t(4) = 0
                End If
            End Set
        End Property

        Property GatherMagic() As Boolean
            Get
                Return Me.m_Dat4_t(0) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(0) = 1
                Else
                    Me.m_Dat4_t(0) = 0
                End If
            End Set
        End Property

        Property GatherFileSize() As Boolean
            Get
                Return Me.m_Dat4_t(3) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(3) = 1
                Else
                    Me.m_Dat4_t(3) = 0
                End If
            End Set
        End Property

        Property GatherFilePath() As Boolean
            Get
                Return Me.m_Dat4_t(2) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(2) = 1
                Else
                    Me.m_Dat4_t(2) = 0
                End If
            End Set
        End Property


        Default Property CaptureFile(ByVal Index As Integer) As String
            Get
                If Index < 0 Or Index > 7 Then Return "Index Error"
                ' For example, index 7 starts at 4103 + 1785 = 5888 and ends at 6142, just before
                ' AuditStartDate at 6143.
                Return AgentUtils.ByteToString(m_Dat4_t, 4103 + (Index * 255), 255)
            End Get
            Set(ByVal Value As String)
                If Index < 0 Or Index > 7 Then Exit Property
                AgentUtils.CopyStringToBytes(Value, m_Dat4_t, 4103 + (Index * 255), 255, True)
            End Set
        End Property

        Property TrackFile(ByVal Index As Integer) As String
            Get
                If Index < 0 Or Index > 7 Then Return "Index Error"
                ' Eight 255-byte slots from 23 to 2062.
                Return AgentUtils.ByteToString(m_Dat4_t, 23 + (Index * 255), 255)
            End Get
            Set(ByVal Value As String)
                If Index < 0 Or Index > 7 Then Exit Property
                AgentUtils.CopyStringToBytes(Value, m_Dat4_t, 23 + (Index * 255), 255, True)
            End Set
        End Property

        Property EnableAuditMessage() As Boolean
            Get
                Return Me.m_Dat4_t(12) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat4_t(12) = 1
                Else
                    Me.m_Dat4_t(12) = 0
                End If
            End Set
        End Property

        Property AuditEndDate() As String
            Get
                Return AgentUtils.ByteToString(m_Dat4_t, 6153, 10)
            End Get
            Set(ByVal Value As String)
                AgentUtils.CopyStringToBytes(Value, m_Dat4_t, 6153, 10, False)
            End Set
        End Property

        Property AuditStartDate() As String
            Get
                Return AgentUtils.ByteToString(m_Dat4_t, 6143, 10)
            End Get
            Set(ByVal Value As String)
                AgentUtils.CopyStringToBytes(Value, m_Dat4_t, 6143, 10, False)
            End Set
        End Property

        Property AuditLevel() As AuditLevels
            Get
                Dim lAuditLevel As Integer
                lAuditLevel = AgentUtils.BytesToInt32(m_Dat4_t, 19)
                ' Any stored value other than 3 or 1 falls through both cases, and the property
                ' returns 0, which is not a member of AuditLevels.
                Select Case lAuditLevel
                    Case 3 : Return AuditLevels.Full
                    Case 1 : Return AuditLevels.Standard
                End Select
            End Get
            Set(ByVal Value As AuditLevels)
                AgentUtils.Int32ToBytes(Value, m_Dat4_t, 19)
            End Set
        End Property

        Property AuditMessage() As String
            Get
                Return m_AuditMessage
            End Get
            Set(ByVal Value As String)
                m_AuditMessage = Value
                ' Stores the length plus one in the last two bytes of the block; for example, "Hi"
                ' records 3. Byte 12, the EnableAuditMessage flag, follows whether the message is
                ' empty.
                AgentUtils.Int16ToBytes(CShort(Value.Length + 1), m_Dat4_t, 8225)
                If Value.Length > 0 Then
                    m_Dat4_t(12) = 1
                Else
                    m_Dat4_t(12) = 0
                End If
            End Set
        End Property

        Property ExcludedFiles() As String
            Get
                Return m_ExcludedFiles
            End Get
            Set(ByVal Value As String)
                m_ExcludedFiles = Value
                AgentUtils.Int16ToBytes(CShort(Value.Length + 1), m_Dat4_t, 8221)
                ' The entry count comes from CountArgs splitting on commas and is stored next to
                ' the length at 8223. ReadConfig passes it back to LoadArgs.
                AgentUtils.Int16ToBytes(CShort(AgentUtils.CountArgs(Value, ","c)), m_Dat4_t, 8223)
            End Set
        End Property

        Property RegKeys() As String
            Get
                Return m_RegKeys
            End Get
            Set(ByVal Value As String)
                m_RegKeys = Value
                AgentUtils.Int16ToBytes(CShort(Value.Length + 1), m_Dat4_t, 8217)
                AgentUtils.Int16ToBytes(CShort(AgentUtils.CountArgs(Value, ","c)), m_Dat4_t, 8219)
            End Set
        End Property

        Property FileExtentions() As String
            Get
                Return m_FileExtentions
            End Get
            Set(ByVal Value As String)
                m_FileExtentions = Value
                AgentUtils.Int16ToBytes(CShort(Value.Length + 1), m_Dat4_t, 8213)
                AgentUtils.Int16ToBytes(CShort(AgentUtils.CountArgs(Value, ","c)), m_Dat4_t, 8215)
            End Set
        End Property

        Property LadFileLocation() As String
            Get
                Return m_LadFileLocation
            End Get
            Set(ByVal Value As String)
                m_LadFileLocation = Value
                ' LadFileLocation stores only a length, with no entry count.
                AgentUtils.Int16ToBytes(CShort(Value.Length + 1), m_Dat4_t, 8211)
            End Set
        End Property

        ReadOnly Property LadFileNameLength() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Dat4_t, 8211)
            End Get
        End Property

        ReadOnly Property FileExtentionLength() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Dat4_t, 8213)
            End Get
        End Property

        ReadOnly Property FileExtentionQty() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Dat4_t, 8215)
            End Get
        End Property

        ReadOnly Property RegKeysLength() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Dat4_t, 8217)
            End Get
        End Property

        ReadOnly Property RegKeysQty() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Dat4_t, 8219)
            End Get
        End Property

        ReadOnly Property ExcludedFilesLength() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Dat4_t, 8221)
            End Get
        End Property

        ReadOnly Property ExcludedFilesQty() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Dat4_t, 8223)
            End Get
        End Property

        ReadOnly Property AuditMessageLength() As Short
            Get
                Return AgentUtils.BytesToInt16(m_Dat4_t, 8225)
            End Get
        End Property
    End Class
#End Region

#Region "Dat5"
    ''' <summary>
    ''' 1024-byte block, written and read only for generation 5 and above. Offsets 0 to 3 hold the
    ''' ID type, 6 the log flag, 208 the console title, 408 the log path, 658 and 662 the retry
    ''' values, 667 to 917 the INI flag and path, 918 to 920 the flags, 921 to 960 the login name
    ''' and password, 961 to 963 the day counts and reset flag, and 964 to 967 the remote key
    ''' length.
    ''' </summary>
    Private Class Dat5_t
        Public m_Dat5_t(1023) As Byte

        Property ActivateAssetIDReset() As Boolean
            Get
                Return Me.m_Dat5_t(963) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat5_t(963) = 1
                Else
                    Me.m_Dat5_t(963) = 0
                End If
            End Set
        End Property

        Property UseUserIniPath() As Boolean
            Get
                Return Me.m_Dat5_t(667) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat5_t(667) = 1
                Else
                    Me.m_Dat5_t(667) = 0
                End If
            End Set
        End Property

        Property RemoteRegKeysLength() As Integer
            Get
                Return AgentUtils.BytesToInt32(Me.m_Dat5_t, 964)
            End Get
            Set(ByVal Value As Integer)
                ' Set by WriteConfig from LoadRemoteAuditKeys. On read it tells ReadConfig how
                ' many key bytes follow this block.
                AgentUtils.Int32ToBytes(Value, m_Dat5_t, 964)
            End Set
        End Property

        Property UserIniPath() As String

            Get
                Return AgentUtils.ByteToString(m_Dat5_t, 668, 250)
            End Get
            Set(ByVal Value As String)
                AgentUtils.CopyStringToBytes(Value, m_Dat5_t, 668, 250, True)
            End Set
        End Property

        Property DefaultIDType() As Integer
            Get
                Return AgentUtils.BytesToInt32(m_Dat5_t, 0)
            End Get
            Set(ByVal Value As Integer)
                AgentUtils.Int32ToBytes(Value, m_Dat5_t, 0)
            End Set
        End Property

        Property RetryAttempts() As Integer
            Get
                Return AgentUtils.BytesToInt32(Me.m_Dat5_t, 662)
            End Get
            Set(ByVal Value As Integer)
                AgentUtils.Int32ToBytes(Value, m_Dat5_t, 662)
            End Set
        End Property

        Property RetryTimeout() As Integer
            Get
                Return AgentUtils.BytesToInt32(Me.m_Dat5_t, 658)
            End Get
            Set(ByVal Value As Integer)
                AgentUtils.Int32ToBytes(Value, m_Dat5_t, 658)
            End Set
        End Property

        Property MultiFiles() As Boolean
            Get
                Return Me.m_Dat5_t(918) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat5_t(918) = 1
                Else
                    Me.m_Dat5_t(918) = 0
                End If
            End Set
        End Property

        Property NonWMIDection() As Boolean
            Get
                Return Me.m_Dat5_t(920) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat5_t(920) = 1
                Else
                    Me.m_Dat5_t(920) = 0
                End If
            End Set
        End Property


        Property WMIDection() As Boolean
            Get
                Return Me.m_Dat5_t(919) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat5_t(919) = 1
                Else
                    Me.m_Dat5_t(919) = 0
                End If
            End Set
        End Property


        Property ConsoleTitle() As String
            Get
                Return AgentUtils.ByteToString(m_Dat5_t, 208, 200)
            End Get
            Set(ByVal Value As String)

                AgentUtils.CopyStringToBytes(Value, m_Dat5_t, 208, 200, True)
            End Set
        End Property

        Property GenerateLog() As Boolean
            Get
                Return Me.m_Dat5_t(6) > 0
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Me.m_Dat5_t(6) = 1
                Else
                    Me.m_Dat5_t(6) = 0
                End If
            End Set
        End Property

        Property LogFilePath() As String
            Get
                Return AgentUtils.ByteToString(m_Dat5_t, 408, 250)
            End Get
            Set(ByVal Value As String)
                AgentUtils.CopyStringToBytes(Value, m_Dat5_t, 408, 250, True)
            End Set
        End Property

        Property LoginName() As String
            Get
                Return AgentUtils.ByteToString(m_Dat5_t, 921, 20)
            End Get
            Set(ByVal Value As String)
                AgentUtils.CopyStringToBytes(Value, m_Dat5_t, 921, 20, True)
            End Set
        End Property

        Property Password() As String
            Get
                Return AgentUtils.ByteToString(m_Dat5_t, 941, 20)
            End Get
            Set(ByVal Value As String)
                AgentUtils.CopyStringToBytes(Value, m_Dat5_t, 941, 20, True)
            End Set
        End Property

        Property HWEveryNdays() As Byte
            Get
                Return Me.m_Dat5_t(961)
            End Get
            Set(ByVal Value As Byte)
                Me.m_Dat5_t(961) = Value
            End Set
        End Property


        Property SWEveryNdays() As Byte
            Get
                Return Me.m_Dat5_t(962)
            End Get
            Set(ByVal Value As Byte)
                Me.m_Dat5_t(962) = Value
            End Set
        End Property

    End Class
#End Region
End Class
