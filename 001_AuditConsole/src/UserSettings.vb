Imports System.Configuration
Imports CR.CR
Imports System.IO
''' <summary>
''' Holds every user option of the console as a public module field, and moves those options between
''' the fields and the XML configuration file found by GetConfigFile. LoadUserSettings loads that
''' file, steps down to the configuration element and then its galnoFen child, and fills each
''' field from a keyed entry, falling back to a built-in default string that is then converted to
''' the field's type. SaveUserSettings loads the same file again, passes each field to UpdateNode,
''' which edits the matching add element or appends a new one, and then rewrites the file in place.
''' Save writes whatever the fields hold at that moment, so calling it before a successful load
''' writes type defaults such as False, 0 or Nothing over the stored options. Both methods return
''' False on an early exit or a caught exception.
''' </summary>
Friend Module UserSettings

#Region " Declarations "
    '//-//////////////////////////////////////////////////////////////
    '//
    '//                 UserSettings Module
    '//
    '//-//////////////////////////////////////////////////////////////

    Private Const cMyClass As String = "UserSettings."

    Public Const cTestMenuCode As String = "1729420"

    Public Const Licence10Node As String = "EUXp7QzXqOlovaYxNP0xsGV5o/EXqQRpb/GGSGwCb9n7ilmuEjuStLBOQHsFCZfjRtZxoH4c3iuKXuGU6qpu6Lkggrs/HEq5K2rPInCdmQBcP8iLvIo3vXGiCgHiNM6ISf8OQVfJIc0bqt88h57SqeyhK0LqJVWaSzUnEQTXsHdht/HTSa9b+hjx4QmA+X+P+T9VXkf8q7C9hrkJM++iDX19OeXvqUZm/evts2/Vo5wIuOoEMxWmlnMGVH/I6vvwK9/mjgAxT1HOhYVWnTQB7eORHYFcCdzEF5YfbkiwT7ayWM4Id/A0B54CuMyOp1OI3w8jaCNSlDiuKqS5Nig48E=="

    ''' <summary>
    ''' Loaded with a default of "1", so it is True when the key is missing. It is written back on
    ''' every save, so it stays True until some caller sets it False before SaveUserSettings runs.
    ''' </summary>
    Public FirstTimeAppRun As Boolean
    ''' <summary>
    ''' These cache and list paths begin with a backslash and carry no drive, so they only form a
    ''' full path once they are appended to a folder that has no trailing separator.
    ''' </summary>
    Public AssetSummaryCache As String = "\Cache\AssetSummary"
    Public NetworkScanCache As String = "\Cache\NetworkScan.xml"
    Public AuditListsFolder As String = "\AuditLists"
    Public Const cDockManager As String = "DockManager.xml"

    ''' <summary>
    ''' Set by LoadUserSettings to the folder that holds the running executable. It is only set
    ''' after both configuration sections have been found, so it stays Nothing if the load exits
    ''' before that point.
    ''' </summary>
    Public AppBase As String  'c:\Program Files\AuditConsole
    ''' <summary>
    ''' Set at the very start of LoadUserSettings to the parent of the per-user application data
    ''' folder that My.Computer reports. Path.GetDirectoryName drops the last folder of that path.
    ''' This field is never written to the configuration file.
    ''' </summary>
    Public UserBase As String  'C:\Documents and Settings\<user>\Application Data\
    ''' <summary>
    ''' Read from the file. When it is missing or empty, LoadUserSettings builds it from the current
    ''' clock, and SaveUserSettings writes it back, so a generated value stays fixed once a save has
    ''' succeeded.
    ''' </summary>
    Public Reference As String
    ''' <summary>
    ''' Taken from the configuration, or from the long built-in default in LoadUserSettings when the
    ''' key is absent. It is written back on save exactly as held.
    ''' </summary>
    Public Licence As String
    Public Const LatestDatabaseVersion As String = "7.1.0"

    Public HelpFileName As String
    Public DataBaseVersionExpected As String
    ''' <summary>
    ''' The default pattern escapes each slash with a backslash, so .NET formatting emits a literal
    ''' "/" instead of the current culture's date separator.
    ''' </summary>
    Public SQLDateFormatString As String
    '-*****************************************************************************
    ' //
    ' // Trace File Control Section
    ' //
    '-*****************************************************************************
    Public TraceFile As String
    ''' <summary>
    ''' Stored in the file as the integer value of the System.Diagnostics.TraceLevel enum. The
    ''' default "0" maps to TraceLevel.Off.
    ''' </summary>
    Public TraceLevel As System.Diagnostics.TraceLevel

    ''' <summary>
    ''' An empty string when the key is absent. LoadUserSettings does not check or open it.
    ''' </summary>
    Public DataBaseConnection As String

    ''' <summary>
    ''' The folder defaults that follow are bare names such as "System" and "Templates", with no
    ''' drive or parent folder.
    ''' </summary>
    Public SystemFolder As String
    Public TemplateFolder As String
    Public DatabasesFolder As String
    Public Agent_CapturedFilesFolder As String
    ''' <summary>
    ''' Defaults to the bare file name "DDL_cmds.txt".
    ''' </summary>
    Public DDLCmdsFile As String
    Public InvLocations As String

    ''' <summary>
    ''' Parsed with CInt from a default of "0". A non-numeric value in the file throws an exception
    ''' and ends the load.
    ''' </summary>
    Public SupportMenu As Integer
    ''' <summary>
    ''' Defaults to True when the key is absent.
    ''' </summary>
    Public SelfAuditNetworkScan As Boolean

    '  INVTimingLog - when true turns on INVTiming logging
    Public INVTimingLog As Boolean
    '  INVTimingFileName - name of file written to if INVTimingLog is true
    Public INVTimingFileName As String

    ''' <summary>
    ''' Round-tripped unchanged between load and save, and an empty string when it is absent.
    ''' </summary>
    Public SelectedAssetTreeTag As String

    '/*****************************************************/
    '// Auto-Loader Configuration
    '/*****************************************************/
    Public AutoLoad_ClearFileAfterImport As Boolean
    ''' <summary>
    ''' The auto-loader flags below are read through CType to Boolean, which accepts "1" and "0" as
    ''' well as the "True" and "False" text that SaveUserSettings writes.
    ''' </summary>
    Public AutoLoad_DeleteFileAfterImport As Boolean
    Public AutoLoad_ResolveUnmatchedSoftware As Boolean
    Public AutoLoad_OverwriteManual As Boolean
    Public AutoLoad_KeepImportLog As Boolean
    ''' <summary>
    ''' Defaults to False when the key is absent.
    ''' </summary>
    Public AutoLoad_RunState As Boolean
    Public AutoLoad_LogFile As String
    Public AutoLoad_DeleteFile As Boolean
    'Time to Run (every)
    Public AutoLoad_Days As Integer
    ''' <summary>
    ''' On load, Days is forced to 0 when it lies outside 0..99, and Hours is forced to 0 outside
    ''' 0..24, so 24 is still accepted. Minutes is forced to 1 outside 0..59.
    ''' </summary>
    Public AutoLoad_Hours As Integer
    Public Autoload_Minutes As Integer

    '-*****************************************************************************
    ' //
    ' // Options Main Section
    ' //
    '-*****************************************************************************
    Public Option_ColorSchemes As String
    ''' <summary>
    ''' An Int16 in memory. It is widened with CInt before saving, so the file holds plain digits.
    ''' </summary>
    Public Option_ActiveColorScheme As Int16

    Public Option_DeleteLoginRecords As Boolean
    ''' <summary>
    ''' An Int16 with a default of 30. A stored value above 32767 cannot be converted, and the load
    ''' ends in its Catch.
    ''' </summary>
    Public Option_DeleteLoginOlderThan As Int16

    Public Option_UpdatePrimaryLogin As Boolean
    ''' <summary>
    ''' An Int16 with a default of 14.
    ''' </summary>
    Public Option_UpdatePrimaryForLast As Int16

    ''' <summary>
    ''' The three lookup options below all default to True.
    ''' </summary>
    Public Option_UseNetBIOS As Boolean
    Public Option_UseActiveDirectory As Boolean
    Public Option_UseNameIPAddressList As Boolean

    ''' <summary>
    ''' The LDAP path and the AD user name and password are kept exactly as read, and are written
    ''' back unchanged on save. All three are empty when absent.
    ''' </summary>
    Public Option_LDAP As String
    Public Option_ADUserName As String
    Public Option_ADPassword As String

    Public Option_DoNotShowUpgradeMessages As Boolean
    '-*****************************************************************************
    ' //
    ' // Agent Main Section
    ' //
    '-*****************************************************************************
    Public Agent_AuditLevel As Agent.AuditLevels
    ''' <summary>
    ''' An enum held in the file as its integer value. CType converts the digits back on load, and
    ''' CInt writes them on save.
    ''' </summary>
    Public Agent_HardFreq As Agent.AuditFrequency    'both, everyday, same day each, never
    ''' <summary>
    ''' A Byte, so only 0..255 loads. A larger number overflows the conversion, and the load stops
    ''' at its Catch with the later fields unassigned.
    ''' </summary>
    Public Agent_HardEveryNDays As Byte 'everyndays if necessary
    Public Agent_SoftFreq As Agent.AuditFrequency
    Public Agent_SoftEveryNDays As Byte
    Public Agent_AuditTrigger As Boolean
    ''' <summary>
    ''' The start and end dates are kept as raw strings and are not parsed or checked here.
    ''' </summary>
    Public Agent_StartDate As String
    Public Agent_EndDate As String
    Public Agent_AuditMessage As Boolean
    Public Agent_AuditTitle As String
    Public Agent_AuditText As String
    Public Agent_Questionnaire As Boolean
    ''' <summary>
    ''' An Int16 read with a default of 0 and saved through CInt.
    ''' </summary>
    Public Agent_DataLocation As Int16 ' file specific, ini specific, or default
    Public Agent_DataFolder As String 'based on agent_datalocation
    Public Agent_UserName As String
    Public Agent_Password As String
    Public Agent_SaveFolder As String
    Public Agent_TrackFile As String
    Public Agent_CaptureFile As String
    Public Agent_CaptureType As String
    Public Agent_CaptureLoc As String
    Public Agent_GenerateLog As Boolean
    Public Agent_LogFilePath As String
    ''' <summary>
    ''' Parsed with CInt from the default "2000"; the next field's default is "50".
    ''' </summary>
    Public Agent_RetryAttempts As Integer   '2000 default
    Public Agent_RetryTimeOut As Integer    '50 default
    ''' <summary>
    ''' The extension defaults are comma-separated upper-case extensions, each followed by a comma,
    ''' including the last one.
    ''' </summary>
    Public Agent_ExtAvailable As String 'MOVED ACROSS FROM INI FILE
    Public Agent_ExtSelected As String  'MOVED ACROSS FROM INI FILE
    ''' <summary>
    ''' The default is a comma-separated list in which folder entries end with a backslash and file
    ''' names do not.
    ''' </summary>
    Public Agent_ExcludedFolderAndFiles As String 'MOVED ACROSS FROM INI FILE

    '-*****************************************************************************
    ' //
    ' // Agent File Information Collection
    ' //
    '-*****************************************************************************
    Public Agent_SpecifyIniPath As Boolean
    ''' <summary>
    ''' Defaults to "c:\".
    ''' </summary>
    Public Agent_IniFilePath As String
    ''' <summary>
    ''' An enum stored as its integer value, with a default of "4".
    ''' </summary>
    Public Agent_DefaultIDType As Agent.IDType
    ''' <summary>
    ''' The file-information flags below default to True only where marked. The others default to
    ''' False.
    ''' </summary>
    Public Agent_FilePath As Boolean 'default true
    Public Agent_FileSize As Boolean 'default true
    Public Agent_MagicNumber As Boolean 'default true
    Public Agent_FileVersion As Boolean 'default true
    Public Agent_CompanyName As Boolean 'default true
    Public Agent_InternalName As Boolean
    Public Agent_OriginalFileName As Boolean
    Public Agent_ProductVersion As Boolean 'default true
    Public Agent_ProductName As Boolean 'default true
    Public Agent_LanguageID As Boolean
    Public Agent_CodePage As Boolean
    Public Agent_LastWriteTime As Boolean
    Public Agent_LastAccessTime As Boolean
    Public Agent_CreateTime As Boolean
    Public Agent_EXEType As Boolean
    Public Agent_Description As Boolean
    Public Agent_UseWMI As Boolean
    Public Agent_UseNonWMI As Boolean
    ''' <summary>
    ''' Neither LoadUserSettings nor SaveUserSettings touches this field, so it keeps its initial
    ''' False until other code assigns it.
    ''' </summary>
    Public Agent_ActivateAssetIDReset As Boolean = False
    Public Agent_CollectRemoteRegKeys As Boolean

    '-*****************************************************************************
    ' //
    ' // Page Section
    ' //
    '-*****************************************************************************
    Public Page_Landscape As Boolean
    ''' <summary>
    ''' Defaults to 0 when the key is absent.
    ''' </summary>
    Public Page_FitWidthToPages As Integer
    ''' <summary>
    ''' The side margins default to 20 and the header and footer margins default to 60, all read as
    ''' plain integers.
    ''' </summary>
    Public Page_MarginLeft As Integer
    Public Page_MarginRight As Integer
    Public Page_MarginTop As Integer
    Public Page_MarginBottom As Integer
    Public Page_MarginHeader As Integer
    Public Page_MarginFooter As Integer
    ''' <summary>
    ''' Read and written under the key "Page.PagerSize", spelled as it stands here.
    ''' </summary>
    Public Page_PagerSize As String
    Public Page_PaperSource As String
    Public Page_HeaderRequired As Boolean
    Public Page_HeaderTextReq As Boolean
    Public Page_HeaderText As String
    ''' <summary>
    ''' The Infragistics alignment enums are stored as integers, with a default of "2" on load, and
    ''' are widened with CInt on save.
    ''' </summary>
    Public Page_HeaderHAlign As Infragistics.Win.HAlign
    Public Page_HeaderVAlign As Infragistics.Win.VAlign
    Public Page_FooterRequired As Boolean
    Public Page_FooterTextReq As Boolean
    Public Page_FooterText As String
    Public Page_FooterHAlign As Infragistics.Win.HAlign
    Public Page_FooterVAlign As Infragistics.Win.VAlign

    '-*****************************************************************************
    ' //
    ' // Track Section  
    ' //
    '-*****************************************************************************
    Public TrackAssetFileMatchChanges As Boolean

    '-*****************************************************************************
    ' //
    ' // Import Section  
    ' //
    '-*****************************************************************************
    Public Import_ClearAll As Boolean
    ''' <summary>
    ''' Read with a default of 10 next to its ClearAll flag, which defaults to False.
    ''' </summary>
    Public Import_ClearNumDays As Integer

    '-*****************************************************************************
    ' //
    ' // Change Section  
    ' //
    '-*****************************************************************************
    Public Changes_ClearAll As Boolean
    ''' <summary>
    ''' Read with a default of 10 next to its ClearAll flag, which defaults to False.
    ''' </summary>
    Public Changes_ClearNumDays As Integer

    '-*****************************************************************************
    ' //
    ' // Console Section  
    ' //
    '-*****************************************************************************
    Public Console_XPos As Integer
    ''' <summary>
    ''' The window geometry defaults to position 10,10 and size 648 by 432 when the keys are absent.
    ''' </summary>
    Public Console_YPos As Integer
    Public Console_Width As Integer
    Public Console_Height As Integer

    '-*****************************************************************************
    ' //
    ' // Audit Asset Section  
    ' //
    '-*****************************************************************************
    Public AuditAsset_UserNames As String
    Public AuditAsset_Passwords As String
    ''' <summary>
    ''' Read with CInt from a default of "180000".
    ''' </summary>
    Public AuditAsset_MaxTimeout As Integer

    '-*****************************************************************************
    ' //
    ' // Registration Section  
    ' //
    '-*****************************************************************************
    Public Reg_Name As String
    Public Reg_Email As String
    Public Reg_Telephone As String
    Public Reg_Country As String
    ''' <summary>
    ''' Parsed with CInt from a default of "0".
    ''' </summary>
    Public Reg_NumberOfComputersToAudit As Integer
    Public Reg_WhereDidYouHearAboutUs As String
    Public Reg_Organization As String
    Public Reg_Address As String
    Public Reg_CityState As String
    Public Reg_ZipPostcode As String
    ''' <summary>
    ''' Defaults to True when the key is absent.
    ''' </summary>
    Public Reg_JoinNewsletterList As Boolean
    '-*****************************************************************************
    ' //
    ' // Upgrade
    ' //
    '-*****************************************************************************
    Public Upgrade_LogFileName As String

    '-*****************************************************************************
    ' //
    ' // Other Info
    ' //
    '-*****************************************************************************
    Public Tree_LastSelectedKey As String

#End Region ' Declarations

#Region " Reading "
    ''' <summary>
    ''' Returns True only after every key has been read and converted. It assigns fields one by one,
    ''' so a failure partway through leaves the earlier fields holding new values and the later ones
    ''' holding whatever they held before.
    ''' </summary>
    Public Function LoadUserSettings() As Boolean
        ' Declared outside the Try so that the Finally block can close the stream if Load throws
        ' while the file is open.
        Dim xmlConfig As FileStream = Nothing
        ' The result stays False on every early exit and on any exception.
        LoadUserSettings = False

        Try
            ' Set before the config file is located, so it holds a value even when the method
            ' exits early below.
            UserBase = Path.GetDirectoryName(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData)
            Dim config As String = GetConfigFile()
            ' With no config file found, nothing is loaded and every field keeps its current
            ' value.
            If config Is Nothing Then Exit Function
            'create the xml document for saving and reading
            Dim xmlDoc As New Xml.XmlDocument
            'open the config file as a stream & load into xmldoc
            xmlConfig = File.OpenRead(config)
            ' The stream is closed as soon as the document is parsed. Setting it to Nothing stops
            ' the Finally block from closing it a second time.
            xmlDoc.Load(xmlConfig)
            xmlConfig.Close()
            xmlConfig = Nothing
            ' The XmlNode indexer returns the first child element with that name, or Nothing when
            ' there is none.
            Dim baseNodes As Xml.XmlNode = xmlDoc("configuration")
            If baseNodes Is Nothing Then
                Trace.WriteLine(cMyClass & "LoadUserSettings No 'configuration' section in configuration file !!")
                Exit Function
            End If
            'get the base node for galnoFen
            baseNodes = baseNodes("galnoFen")
            ' A missing galnoFen section ends the load with False before any field is assigned.
            If baseNodes Is Nothing Then
                Trace.WriteLine(cMyClass & "LoadUserSettings No 'galnoFen' section in configuration file !!")
                Exit Function
            End If
            ' Application.ExecutablePath is the full path of the running executable, so this keeps
            ' only its folder.
            AppBase = Path.GetDirectoryName(Application.ExecutablePath)

            '/******************************************************/
            '//
            '// From END USER section - important parts
            '//
            '/******************************************************/
            Reference = GetConfigNode(xmlDoc, baseNodes, "Reference", "")
            ' An empty Reference is replaced by a timestamp: a four-digit year, then two digits
            ' each for month, day, hour, minute and second, then the milliseconds padded to four
            ' digits. For example, a millisecond value of 7 becomes "0007", which gives 18 digits
            ' in all.
            If Reference.Length = 0 Then
                With Now()
                    Reference = Format(.Year, "0000") _
                     & Format(.Month, "00") _
                     & Format(.Day, "00")
                    Reference = Reference & Format(.Hour, "00") _
                     & Format(.Minute, "00") _
                     & Format(.Second, "00")
                    Reference = Reference & Format(.Millisecond, "0000")
                End With
            End If
            ' The trace file name defaults to a fixed path at the root of drive C.
            TraceFile = GetConfigNode(xmlDoc, baseNodes, "Trace.FileName", "C:\AuditConsole.log")
            ' The text is converted to the enum through its integer value. For example, "0"
            ' becomes Off. A non-numeric value throws and ends the load.
            TraceLevel = CType(GetConfigNode(xmlDoc, baseNodes, "Trace.TraceLevel", "0"), System.Diagnostics.TraceLevel)

            DataBaseConnection = GetConfigNode(xmlDoc, baseNodes, "Database.Connection", "")

            ' The level is applied as soon as it is parsed. Because the call has already run, a
            ' failure on any later key leaves the new trace level in effect.
            Utils.TraceLevelChange(TraceLevel)

            ' CBool turns "1" into True and "0" into False, and it also accepts the "True" or
            ' "False" that SaveUserSettings writes.
            FirstTimeAppRun = CBool(GetConfigNode(xmlDoc, baseNodes, "FirstTimeAppRun", "1"))

            SupportMenu = CInt(GetConfigNode(xmlDoc, baseNodes, "SupportMenu", "0"))
            INVTimingLog = CBool(GetConfigNode(xmlDoc, baseNodes, "INVTimingLog", "0"))
            ' The timing log file name defaults to a fixed path at the root of drive C.
            INVTimingFileName = GetConfigNode(xmlDoc, baseNodes, "INVTimingFileName", "C:\INVTiming.log")

            SelectedAssetTreeTag = GetConfigNode(xmlDoc, baseNodes, "SelectedAssetTreeTag", "")

            SelfAuditNetworkScan = CBool(GetConfigNode(xmlDoc, baseNodes, "SelfAuditNetworkScan", "1"))
            ' When the key is absent, Licence takes the built-in default string shown here.
            Licence = GetConfigNode(xmlDoc, baseNodes, "Licence", "L85i/L2bHpv/Y1uLISGGWNuWsLtQvfWuplOoaV/+PQBSuiVvZPVMPNuceAi1UnVnp4QQOb8pZTqAOdi6QU0DDBMzX6dYx3Y7BjXJZMFHezaB0O3qDi109qhzU/6CaZAsZesb+vp2lXezYsWIQBcf6v35y3sbv/WoUG7dlRZBzqeMpUMHK+cqzO5YimIcvi/1hALuvRduZFNZAMOBeRsNV76ijk15Sea35XqSXAI4VOR1uGsyBgaHgGqTdt0w/AlxMp5UAUSCuXWe9nRfVUAFihLXLxM54tkoJ0t+l07Gtis2PEeeiM6s8Lm5A//w+M+A2SPmEojbKbBxmLjhqu7w/N==")

            '/******************************************************/
            '//
            '// Start From ADMIN section - important parts
            '//
            '/******************************************************/

            SystemFolder = GetConfigNode(xmlDoc, baseNodes, "Folders.System", "System")
            ' These folder names default to bare names. None of them is checked for existence
            ' here.
            TemplateFolder = GetConfigNode(xmlDoc, baseNodes, "Folders.Template", "Templates")
            DatabasesFolder = GetConfigNode(xmlDoc, baseNodes, "Folders.Databases", "Databases")
            ' Read from the key "Agent.CapturedFiles", with the default "Captured Files".
            Agent_CapturedFilesFolder = GetConfigNode(xmlDoc, baseNodes, "Agent.CapturedFiles", "Captured Files")
            InvLocations = GetConfigNode(xmlDoc, baseNodes, "Folders.InvLocations", "")

            DDLCmdsFile = GetConfigNode(xmlDoc, baseNodes, "Files.DDLCmdsFile", "DDL_cmds.txt")

            HelpFileName = GetConfigNode(xmlDoc, baseNodes, "HelpFileName", "v7 Help.chm")

            ' The default here differs from LatestDatabaseVersion above. Each is only stored;
            ' neither is compared with the other in this module.
            DataBaseVersionExpected = GetConfigNode(xmlDoc, baseNodes, "DataBaseVersionExpected", "7.0.5")
            ' In XML this default is read back as the same escaped pattern, so the slashes stay
            ' literal when it is used with ToString.
            SQLDateFormatString = GetConfigNode(xmlDoc, baseNodes, "SQLDateFormatString", "yyyy\/MM\/dd HH:mm:ss")

            ' Each Boolean below goes through CType, so "1" and "True" both give True, while "0"
            ' and "False" both give False.
            AutoLoad_ClearFileAfterImport = CType(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.ClearFileAfterImport", "0"), Boolean)
            AutoLoad_DeleteFileAfterImport = CType(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.DeleteFileAfterImport", "1"), Boolean)
            AutoLoad_ResolveUnmatchedSoftware = CType(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.ResolveUnmatchedSoftware", "0"), Boolean)
            AutoLoad_OverwriteManual = CType(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.OverwriteManual", "0"), Boolean)
            AutoLoad_KeepImportLog = CType(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.KeepImportLog", "1"), Boolean)
            AutoLoad_RunState = CType(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.RunState", "0"), Boolean)
            AutoLoad_LogFile = GetConfigNode(xmlDoc, baseNodes, "AutoLoad.LogFile", "c:\AutoLoader.log")
            AutoLoad_DeleteFile = CType(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.DeleteFile", "1"), Boolean)

            ' A stored value of 150 for Days is forced back to 0. Negative numbers are reset the
            ' same way.
            AutoLoad_Days = CInt(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.Days", "0"))
            If (AutoLoad_Days > 99) Or (AutoLoad_Days < 0) Then AutoLoad_Days = 0
            AutoLoad_Hours = CInt(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.Hours", "0"))
            If (AutoLoad_Hours > 24) Or (AutoLoad_Hours < 0) Then AutoLoad_Hours = 0
            Autoload_Minutes = CInt(GetConfigNode(xmlDoc, baseNodes, "AutoLoad.Minutes", "1"))
            ' Minutes falls back to 1, not 0. For example, a stored 75 becomes 1.
            If (Autoload_Minutes > 59) Or (Autoload_Minutes < 0) Then Autoload_Minutes = 1

            ' The default is a semicolon-separated list in groups of three: a name followed by two
            ' eight-digit hex values. It holds four groups, Classic, Gray, Green and Yellow, and
            ' ends with a semicolon.
            Option_ColorSchemes = GetConfigNode(xmlDoc, baseNodes, "Options.ColorSchemes", "Classic;ffffffff;ffffffff;Gray;ffffffff;ffeeeeee;Green;ffffffff;ffe1f0d1;Yellow;fff9fbac;ffffffff;")
            ' The active scheme is stored as a number, with a default of 3.
            Option_ActiveColorScheme = CType(GetConfigNode(xmlDoc, baseNodes, "Options.ActiveColorScheme", "3"), Int16)
            Option_DeleteLoginRecords = CType(GetConfigNode(xmlDoc, baseNodes, "Option.DeleteLoginRecords", "1"), Boolean)
            ' Note that these Option keys use the singular prefix "Option." while the colour keys
            ' above use "Options.".
            Option_DeleteLoginOlderThan = CType(GetConfigNode(xmlDoc, baseNodes, "Option.DeleteLoginOlderThan", "30"), Int16)
            Option_UpdatePrimaryLogin = CType(GetConfigNode(xmlDoc, baseNodes, "Option.UpdatePrimaryLogin", "0"), Boolean)
            Option_UpdatePrimaryForLast = CType(GetConfigNode(xmlDoc, baseNodes, "Option.UpdatePrimaryForLast", "14"), Int16)
            Option_UseNetBIOS = CType(GetConfigNode(xmlDoc, baseNodes, "Option.UseNetBIOS", "1"), Boolean)
            Option_UseActiveDirectory = CType(GetConfigNode(xmlDoc, baseNodes, "Option.UseActiveDirectory", "1"), Boolean)
            Option_UseNameIPAddressList = CType(GetConfigNode(xmlDoc, baseNodes, "Option.UseNameIPAddressList", "1"), Boolean)

            Option_LDAP = GetConfigNode(xmlDoc, baseNodes, "Option.LDAP", "")
            Option_ADUserName = GetConfigNode(xmlDoc, baseNodes, "Option.ADUserName", "")
            Option_ADPassword = GetConfigNode(xmlDoc, baseNodes, "Option.ADPassword", "")

            Option_DoNotShowUpgradeMessages = CType(GetConfigNode(xmlDoc, baseNodes, "Option.DoNotShowUpgradeMessages", "0"), Boolean)

            '/************* Agent *************/
            Agent_AuditLevel = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.AuditLevel", "1"), Agent.AuditLevels)
            ' The audit frequency enums default to "0" and are converted through their integer
            ' values.
            Agent_HardFreq = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.HardFreq", "0"), Agent.AuditFrequency)    'both, everyday, same day each, never
            ' Defaults to 14. A value above 255 cannot fit in a Byte and ends the load at the
            ' Catch.
            Agent_HardEveryNDays = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.HardEveryNDays", "14"), Byte) 'everyndays if necessary
            Agent_SoftFreq = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.SoftFreq", "0"), Agent.AuditFrequency)
            Agent_SoftEveryNDays = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.SoftEveryNDays", "14"), Byte)
            Agent_AuditTrigger = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.AuditTrigger", "0"), Boolean)
            Agent_StartDate = GetConfigNode(xmlDoc, baseNodes, "Agent.StartDate", "")
            Agent_EndDate = GetConfigNode(xmlDoc, baseNodes, "Agent.EndDate", "")
            Agent_AuditMessage = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.AuditMessage", "0"), Boolean)
            Agent_AuditTitle = GetConfigNode(xmlDoc, baseNodes, "Agent.AuditTitle", "Audit")
            Agent_AuditText = GetConfigNode(xmlDoc, baseNodes, "Agent.AuditText", "Please wait audit in progress")
            Agent_Questionnaire = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.Questionnaire", "0"), Boolean)
            ' Read as an Int16 with a default of 0.
            Agent_DataLocation = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.DataLocation", "0"), Int16) ' file specific, ini specific, or default
            Agent_DataFolder = GetConfigNode(xmlDoc, baseNodes, "Agent.DataFolder", "") 'based on agent_datalocation
            Agent_UserName = GetConfigNode(xmlDoc, baseNodes, "Agent.UserName", "")
            ' The agent password is kept as the exact text read from the file.
            Agent_Password = GetConfigNode(xmlDoc, baseNodes, "Agent.Password", "")
            Agent_SaveFolder = GetConfigNode(xmlDoc, baseNodes, "Agent.SaveFolder", "")
            Agent_TrackFile = GetConfigNode(xmlDoc, baseNodes, "Agent.TrackFile", "")
            Agent_CaptureFile = GetConfigNode(xmlDoc, baseNodes, "Agent.CaptureFile", "")
            Agent_CaptureType = GetConfigNode(xmlDoc, baseNodes, "Agent.CaptureType", "")
            Agent_CaptureLoc = GetConfigNode(xmlDoc, baseNodes, "Agent.CaptureLoc", "")
            Agent_GenerateLog = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.GenerateLog", "0"), Boolean)
            ' The agent log path defaults to a fixed file at the root of drive C.
            Agent_LogFilePath = GetConfigNode(xmlDoc, baseNodes, "Agent.LogFilePath", "c:\agent32.log")
            ' Both retry values go through CInt, so a non-numeric entry throws and ends the load.
            Agent_RetryAttempts = CInt(GetConfigNode(xmlDoc, baseNodes, "Agent.RetryAttempts", "2000"))   '2000 default
            Agent_RetryTimeOut = CInt(GetConfigNode(xmlDoc, baseNodes, "Agent.RetryTimeOut", "50"))    '50 default
            'New additions to the rego file....
            Agent_ExtAvailable = GetConfigNode(xmlDoc, baseNodes, "Agent.ExtAvailable", "AVI,BAT,BMP,COM,DLL,GIF,JPG,MP3,SYS,")
            ' Only EXE is selected by default. The list format matches the available-extensions
            ' list above it.
            Agent_ExtSelected = GetConfigNode(xmlDoc, baseNodes, "Agent.ExtSelected", "EXE,")
            ' The default exclusion list is built by concatenation into one comma-separated
            ' string, with a comma after every entry, the last one included.
            Agent_ExcludedFolderAndFiles = GetConfigNode(xmlDoc, baseNodes, "Agent.ExcludedFolderAndFiles", "pagefile.sys," _
                                                         & "Recycler\," _
                                                         & "Temporary Internet Files\," _
                                                         & "Tmp\," _
                                                         & "SYSTEM VOLUME INFORMATION\," _
                                                         & "Temp\," _
                                                         & "setup.exe," _
                                                         & "install.exe," _
                                                         & "System\," _
                                                         & "System32\," _
                                                         & "Windows\," _
                                                         & "WINNT\," _
                                                         & "\Recycled,")


            '/************* Agent File Information Collection *************/
            Agent_FilePath = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.FilePath", "1"), Boolean) 'default true
            ' Unlike the flags that default to "0", these read "1" when the key is absent, so they
            ' start out True.
            Agent_FileSize = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.FileSize", "1"), Boolean) 'default true
            Agent_MagicNumber = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.MagicNumber", "1"), Boolean) 'default true
            Agent_FileVersion = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.FileVersion", "1"), Boolean) 'default true
            Agent_CompanyName = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.CompanyName", "1"), Boolean) 'default true
            Agent_InternalName = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.InternalName", "0"), Boolean)
            Agent_OriginalFileName = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.OriginalFileName", "0"), Boolean)
            Agent_ProductVersion = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.ProductVersion", "1"), Boolean) 'default true
            Agent_ProductName = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.ProductName", "1"), Boolean) 'default true
            Agent_LanguageID = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.LanguageID", "0"), Boolean)
            Agent_CodePage = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.CodePage", "0"), Boolean)
            Agent_LastWriteTime = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.LastWriteTime", "0"), Boolean)
            Agent_LastAccessTime = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.LastAccessTime", "0"), Boolean)
            Agent_CreateTime = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.CreateTime", "0"), Boolean)
            Agent_EXEType = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.EXEType", "0"), Boolean)
            Agent_Description = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.Description", "0"), Boolean)

            ' Both WMI and non-WMI collection default to True when their keys are absent.
            Agent_UseWMI = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.UseWMI", "1"), Boolean) 'default true
            Agent_UseNonWMI = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.UseNonWMI", "1"), Boolean) 'default true

            Agent_SpecifyIniPath = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.SpecifyIniPath", "0"), Boolean)
            ' Defaults to "c:\". It is only a stored string and is not checked for existence.
            Agent_IniFilePath = GetConfigNode(xmlDoc, baseNodes, "Agent.IniFilePath", "c:\")
            ' The enum value defaults to "4" and is converted through its integer value.
            Agent_DefaultIDType = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.DefaultIDType", "4"), Agent.IDType)
            Agent_CollectRemoteRegKeys = CType(GetConfigNode(xmlDoc, baseNodes, "Agent.CollectRemoteRegKeys", "0"), Boolean)
            '/************* Print Page Settings *************/
            Page_Landscape = CType(GetConfigNode(xmlDoc, baseNodes, "Page.Landscape", "0"), Boolean)
            ' CInt with a default of "0". The margins below default to 20 for the page edges and
            ' 60 for the header and footer.
            Page_FitWidthToPages = CInt(GetConfigNode(xmlDoc, baseNodes, "Page.FitWidthToPages", "0"))
            Page_MarginLeft = CInt(GetConfigNode(xmlDoc, baseNodes, "Page.MarginLeft", "20"))
            Page_MarginRight = CInt(GetConfigNode(xmlDoc, baseNodes, "Page.MarginRight", "20"))
            Page_MarginTop = CInt(GetConfigNode(xmlDoc, baseNodes, "Page.MarginTop", "20"))
            Page_MarginBottom = CInt(GetConfigNode(xmlDoc, baseNodes, "Page.MarginBottom", "20"))
            Page_MarginHeader = CInt(GetConfigNode(xmlDoc, baseNodes, "Page.MarginHeader", "60"))
            Page_MarginFooter = CInt(GetConfigNode(xmlDoc, baseNodes, "Page.MarginFooter", "60"))
            Page_PagerSize = GetConfigNode(xmlDoc, baseNodes, "Page.PagerSize", "")
            Page_PaperSource = GetConfigNode(xmlDoc, baseNodes, "Page.PaperSource", "")
            ' The header and its text both default to required, which is True. The header text
            ' itself defaults to empty.
            Page_HeaderRequired = CType(GetConfigNode(xmlDoc, baseNodes, "Page.HeaderRequired", "1"), Boolean)
            Page_HeaderTextReq = CType(GetConfigNode(xmlDoc, baseNodes, "Page.HeaderTextReq", "1"), Boolean)
            Page_HeaderText = GetConfigNode(xmlDoc, baseNodes, "Page.HeaderText", "")
            ' The alignment digits are cast straight to the Infragistics enums. A number that
            ' matches no member is still accepted by CType.
            Page_HeaderHAlign = CType(GetConfigNode(xmlDoc, baseNodes, "Page.HeaderHAlign", "2"), Infragistics.Win.HAlign)
            Page_HeaderVAlign = CType(GetConfigNode(xmlDoc, baseNodes, "Page.HeaderVAlign", "2"), Infragistics.Win.VAlign)
            Page_FooterRequired = CType(GetConfigNode(xmlDoc, baseNodes, "Page.FooterRequired", "1"), Boolean)
            Page_FooterTextReq = CType(GetConfigNode(xmlDoc, baseNodes, "Page.FooterTextReq", "1"), Boolean)
            Page_FooterText = GetConfigNode(xmlDoc, baseNodes, "Page.FooterText", "")
            Page_FooterHAlign = CType(GetConfigNode(xmlDoc, baseNodes, "Page.FooterHAlign", "2"), Infragistics.Win.HAlign)
            Page_FooterVAlign = CType(GetConfigNode(xmlDoc, baseNodes, "Page.FooterVAlign", "2"), Infragistics.Win.VAlign)

            ' Defaults to True, under the key "Track.AssetFileMatchChanges".
            TrackAssetFileMatchChanges = CType(GetConfigNode(xmlDoc, baseNodes, "Track.AssetFileMatchChanges", "1"), Boolean)

            Import_ClearAll = CType(GetConfigNode(xmlDoc, baseNodes, "Import.ClearAll", "0"), Boolean)
            ' Import and change history both default to ClearAll False with a 10-day figure.
            Import_ClearNumDays = CInt(GetConfigNode(xmlDoc, baseNodes, "Import.ClearNumDays", "10"))

            Changes_ClearAll = CType(GetConfigNode(xmlDoc, baseNodes, "Changes.ClearAll", "0"), Boolean)
            Changes_ClearNumDays = CInt(GetConfigNode(xmlDoc, baseNodes, "Changes.ClearNumDays", "10"))

            ' The window geometry is read with no range check, so off-screen or zero values load
            ' exactly as stored.
            Console_XPos = CInt(GetConfigNode(xmlDoc, baseNodes, "Console.XPos", "10"))
            Console_YPos = CInt(GetConfigNode(xmlDoc, baseNodes, "Console.YPos", "10"))
            Console_Width = CInt(GetConfigNode(xmlDoc, baseNodes, "Console.Width", "648"))
            Console_Height = CInt(GetConfigNode(xmlDoc, baseNodes, "Console.Height", "432"))

            AuditAsset_UserNames = GetConfigNode(xmlDoc, baseNodes, "AuditAsset.UserNames", "")
            AuditAsset_Passwords = GetConfigNode(xmlDoc, baseNodes, "AuditAsset.Passwords", "")
            ' This is the only AuditAsset number. It defaults to 180000 and is parsed with CInt.
            AuditAsset_MaxTimeout = CInt(GetConfigNode(xmlDoc, baseNodes, "AuditAsset.MaxTimeout", "180000"))

            Reg_Name = GetConfigNode(xmlDoc, baseNodes, "Reg.Name", "")
            Reg_Email = GetConfigNode(xmlDoc, baseNodes, "Reg.Email", "")
            Reg_Telephone = GetConfigNode(xmlDoc, baseNodes, "Reg.Telephone", "")
            Reg_Country = GetConfigNode(xmlDoc, baseNodes, "Reg.Country", "")
            ' Defaults to 0 when absent.
            Reg_NumberOfComputersToAudit = CInt(GetConfigNode(xmlDoc, baseNodes, "Reg.NumberOfComputersToAudit", "0"))
            Reg_WhereDidYouHearAboutUs = GetConfigNode(xmlDoc, baseNodes, "Reg.WhereDidYouHearAboutUs", "")
            Reg_Organization = GetConfigNode(xmlDoc, baseNodes, "Reg.Organization", "")
            Reg_Address = GetConfigNode(xmlDoc, baseNodes, "Reg.Address", "")
            Reg_CityState = GetConfigNode(xmlDoc, baseNodes, "Reg.CityState", "")
            Reg_ZipPostcode = GetConfigNode(xmlDoc, baseNodes, "Reg.ZipPostcode", "")
            ' Read under the key "Reg.JoinNewsletterList", with a default of True.
            Reg_JoinNewsletterList = CType(GetConfigNode(xmlDoc, baseNodes, "Reg.JoinNewsletterList", "1"), Boolean)

            ' Defaults to the bare file name "Import.log".
            Upgrade_LogFileName = GetConfigNode(xmlDoc, baseNodes, "Upgrade.LogFileName", "Import.log")


            'this is the last one selected in the tree
            Tree_LastSelectedKey = GetConfigNode(xmlDoc, baseNodes, "Tree.LastSelectedKey", "")

            ' Reached only when every key above has been read and converted without an exception.
            LoadUserSettings = True

        Catch ex As Exception
            ' Any IO, XML or conversion failure is logged here, and the result stays False.
            Utils.LogError("UserSettings.LoadUserSettings", ex, False)

        Finally
            'clean up any resources
            If xmlConfig IsNot Nothing Then
                ' The stream is only still open here if Load threw between the open and the close
                ' above.
                xmlConfig.Close()
                xmlConfig = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' The file is read again before writing, so entries under galnoFen that this method does not
    ''' write, and any other sections, are kept as they were. Returns True only after the truncated
    ''' file has been written.
    ''' </summary>
    Public Function SaveUserSettings() As Boolean
        Dim xmlConfig As FileStream = Nothing
        SaveUserSettings = False

        Try
            ' Save needs an existing file. When no config file is found, nothing is written and
            ' the result is False.
            Dim config As String = GetConfigFile()
            'if file does not exist nowhere to save to !
            If config Is Nothing Then Exit Function

            ' The target path is traced before any read, so a failed save still shows which file
            ' it tried.
            Trace.WriteLine(cMyClass & "SaveUserSettings Save to '" & config & "'")

            'create the xml document for saving and reading
            Dim xmlDoc As New Xml.XmlDocument
            'open the config file as a stream & load into xmldoc
            xmlConfig = File.OpenRead(config)
            ' Same pattern as the load: parse, then close at once, so the file is free for the
            ' truncating open further down.
            xmlDoc.Load(xmlConfig)
            xmlConfig.Close()
            xmlConfig = Nothing
            'get the base node for configuration
            Dim baseNodes As Xml.XmlNode = xmlDoc("configuration")
            ' A missing configuration element ends the save with False, and the file is left
            ' unwritten.
            If baseNodes Is Nothing Then
                Trace.WriteLine(cMyClass & "SaveUserSettings No 'configuration' section in configuration file !!")
                Exit Function
            End If
            'get the base node for galnoFen
            baseNodes = baseNodes("galnoFen")
            If baseNodes Is Nothing Then
                Trace.WriteLine(cMyClass & "SaveUserSettings No 'galnoFen' section in configuration file !!")
                ' A missing galnoFen section also ends the save before anything is written.
                Exit Function
            End If

            ' UpdateNode takes a String, so each Boolean passed below becomes "True" or "False"
            ' text, which CBool and CType read back on load.
            UpdateNode(xmlDoc, baseNodes, "SelectedAssetTreeTag", SelectedAssetTreeTag)
            UpdateNode(xmlDoc, baseNodes, "FirstTimeAppRun", FirstTimeAppRun)
            UpdateNode(xmlDoc, baseNodes, "SelfAuditNetworkScan", SelfAuditNetworkScan)
            UpdateNode(xmlDoc, baseNodes, "Reference", Reference)
            UpdateNode(xmlDoc, baseNodes, "Licence", Licence)
            UpdateNode(xmlDoc, baseNodes, "Trace.FileName", TraceFile)
            ' The enum is widened to an integer so the file gets digits, which match the
            ' conversion used by LoadUserSettings.
            UpdateNode(xmlDoc, baseNodes, "Trace.TraceLevel", CInt(TraceLevel))

            ' Written unchanged. An empty connection string stays empty.
            UpdateNode(xmlDoc, baseNodes, "Database.Connection", DataBaseConnection)


            ' The folder keys use the same names as the load, so the values round-trip.
            UpdateNode(xmlDoc, baseNodes, "Folders.System", SystemFolder)
            UpdateNode(xmlDoc, baseNodes, "Folders.Template", TemplateFolder)
            UpdateNode(xmlDoc, baseNodes, "Folders.Databases", DatabasesFolder)
            UpdateNode(xmlDoc, baseNodes, "Folders.InvLocations", InvLocations)
            UpdateNode(xmlDoc, baseNodes, "Files.DDLCmdsFile", DDLCmdsFile)

            UpdateNode(xmlDoc, baseNodes, "AutoLoad.ClearFileAfterImport", AutoLoad_ClearFileAfterImport)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.DeleteFileAfterImport", AutoLoad_DeleteFileAfterImport)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.ResolveUnmatchedSoftware", AutoLoad_ResolveUnmatchedSoftware)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.OverwriteManual", AutoLoad_OverwriteManual)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.KeepImportLog", AutoLoad_KeepImportLog)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.RunState", AutoLoad_RunState)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.LogFile", AutoLoad_LogFile)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.DeleteFile", AutoLoad_DeleteFile)
            ' The auto-loader interval is written as held. The range check only happens on load,
            ' so an out-of-range value set in memory is saved as it is.
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.Days", AutoLoad_Days)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.Hours", AutoLoad_Hours)
            UpdateNode(xmlDoc, baseNodes, "AutoLoad.Minutes", Autoload_Minutes)

            UpdateNode(xmlDoc, baseNodes, "Options.ColorSchemes", Option_ColorSchemes)
            ' Widened from Int16 to an integer, then converted to digit text by the String
            ' parameter.
            UpdateNode(xmlDoc, baseNodes, "Options.ActiveColorScheme", CInt(Option_ActiveColorScheme))
            UpdateNode(xmlDoc, baseNodes, "Option.DeleteLoginRecords", Option_DeleteLoginRecords)
            UpdateNode(xmlDoc, baseNodes, "Option.DeleteLoginOlderThan", Option_DeleteLoginOlderThan)
            UpdateNode(xmlDoc, baseNodes, "Option.UpdatePrimaryLogin", Option_UpdatePrimaryLogin)
            UpdateNode(xmlDoc, baseNodes, "Option.UpdatePrimaryForLast", Option_UpdatePrimaryForLast)
            UpdateNode(xmlDoc, baseNodes, "Option.UseNetBIOS", Option_UseNetBIOS)
            UpdateNode(xmlDoc, baseNodes, "Option.UseActiveDirectory", Option_UseActiveDirectory)
            UpdateNode(xmlDoc, baseNodes, "Option.UseNameIPAddressList", Option_UseNameIPAddressList)
            UpdateNode(xmlDoc, baseNodes, "Option.LDAP", Option_LDAP)
            UpdateNode(xmlDoc, baseNodes, "Option.ADUserName", Option_ADUserName)
            UpdateNode(xmlDoc, baseNodes, "Option.ADPassword", Option_ADPassword)
            UpdateNode(xmlDoc, baseNodes, "Option.DoNotShowUpgradeMessages", Option_DoNotShowUpgradeMessages)

            UpdateNode(xmlDoc, baseNodes, "Agent.AuditLevel", CInt(Agent_AuditLevel))
            UpdateNode(xmlDoc, baseNodes, "Agent.HardFreq", CInt(Agent_HardFreq))    'both, everyday, same day each, never
            ' A Byte converts to its decimal digits, which fit the Byte conversion on the next
            ' load.
            UpdateNode(xmlDoc, baseNodes, "Agent.HardEveryNDays", Agent_HardEveryNDays) 'everyndays if necessary
            UpdateNode(xmlDoc, baseNodes, "Agent.SoftFreq", CInt(Agent_SoftFreq))
            UpdateNode(xmlDoc, baseNodes, "Agent.SoftEveryNDays", Agent_SoftEveryNDays)
            UpdateNode(xmlDoc, baseNodes, "Agent.AuditTrigger", Agent_AuditTrigger)
            UpdateNode(xmlDoc, baseNodes, "Agent.StartDate", Agent_StartDate)
            UpdateNode(xmlDoc, baseNodes, "Agent.EndDate", Agent_EndDate)
            UpdateNode(xmlDoc, baseNodes, "Agent.AuditMessage", Agent_AuditMessage)
            UpdateNode(xmlDoc, baseNodes, "Agent.AuditTitle", Agent_AuditTitle)
            UpdateNode(xmlDoc, baseNodes, "Agent.AuditText", Agent_AuditText)
            UpdateNode(xmlDoc, baseNodes, "Agent.Questionnaire", Agent_Questionnaire)
            ' Agent_DataLocation is already an Int16. CInt only widens it before the text
            ' conversion.
            UpdateNode(xmlDoc, baseNodes, "Agent.DataLocation", CInt(Agent_DataLocation)) ' file specific, ini specific, or default
            UpdateNode(xmlDoc, baseNodes, "Agent.DataFolder", Agent_DataFolder) 'based on agent_datalocation
            UpdateNode(xmlDoc, baseNodes, "Agent.UserName", Agent_UserName)
            UpdateNode(xmlDoc, baseNodes, "Agent.Password", Agent_Password)
            UpdateNode(xmlDoc, baseNodes, "Agent.SaveFolder", Agent_SaveFolder)
            UpdateNode(xmlDoc, baseNodes, "Agent.TrackFile", Agent_TrackFile)
            UpdateNode(xmlDoc, baseNodes, "Agent.CaptureFile", Agent_CaptureFile)
            UpdateNode(xmlDoc, baseNodes, "Agent.CaptureType", Agent_CaptureType)
            UpdateNode(xmlDoc, baseNodes, "Agent.CaptureLoc", Agent_CaptureLoc)
            UpdateNode(xmlDoc, baseNodes, "Agent.GenerateLog", Agent_GenerateLog)
            UpdateNode(xmlDoc, baseNodes, "Agent.LogFilePath", Agent_LogFilePath)
            UpdateNode(xmlDoc, baseNodes, "Agent.RetryAttempts", Agent_RetryAttempts)   '2000 default
            UpdateNode(xmlDoc, baseNodes, "Agent.RetryTimeOut", Agent_RetryTimeOut)    '50 default
            ' The extension and exclusion lists are saved as single comma-separated strings,
            ' exactly as held.
            UpdateNode(xmlDoc, baseNodes, "Agent.ExtAvailable", Agent_ExtAvailable)
            UpdateNode(xmlDoc, baseNodes, "Agent.ExtSelected", Agent_ExtSelected)
            UpdateNode(xmlDoc, baseNodes, "Agent.ExcludedFolderAndFiles", Agent_ExcludedFolderAndFiles)
            UpdateNode(xmlDoc, baseNodes, "Agent.FilePath", Agent_FilePath)
            UpdateNode(xmlDoc, baseNodes, "Agent.FileSize", Agent_FileSize)
            UpdateNode(xmlDoc, baseNodes, "Agent.MagicNumber", Agent_MagicNumber)
            UpdateNode(xmlDoc, baseNodes, "Agent.FileVersion", Agent_FileVersion)
            UpdateNode(xmlDoc, baseNodes, "Agent.CompanyName", Agent_CompanyName)
            UpdateNode(xmlDoc, baseNodes, "Agent.InternalName", Agent_InternalName)
            UpdateNode(xmlDoc, baseNodes, "Agent.OriginalFileName", Agent_OriginalFileName)
            UpdateNode(xmlDoc, baseNodes, "Agent.ProductVersion", Agent_ProductVersion)
            UpdateNode(xmlDoc, baseNodes, "Agent.ProductName", Agent_ProductName)
            UpdateNode(xmlDoc, baseNodes, "Agent.LanguageID", Agent_LanguageID)
            UpdateNode(xmlDoc, baseNodes, "Agent.CodePage", Agent_CodePage)
            UpdateNode(xmlDoc, baseNodes, "Agent.LastWriteTime", Agent_LastWriteTime)
            UpdateNode(xmlDoc, baseNodes, "Agent.LastAccessTime", Agent_LastAccessTime)
            UpdateNode(xmlDoc, baseNodes, "Agent.CreateTime", Agent_CreateTime)
            UpdateNode(xmlDoc, baseNodes, "Agent.EXEType", Agent_EXEType)
            UpdateNode(xmlDoc, baseNodes, "Agent.Description", Agent_Description)
            UpdateNode(xmlDoc, baseNodes, "Agent.UseWMI", Agent_UseWMI) 'default true
            UpdateNode(xmlDoc, baseNodes, "Agent.UseNonWMI", Agent_UseNonWMI) 'default true
            UpdateNode(xmlDoc, baseNodes, "Agent.SpecifyIniPath", Agent_SpecifyIniPath)
            UpdateNode(xmlDoc, baseNodes, "Agent.IniFilePath", Agent_IniFilePath)
            ' The ID type enum is saved as digits, matching the CType conversion used on load.
            UpdateNode(xmlDoc, baseNodes, "Agent.DefaultIDType", CInt(Agent_DefaultIDType))
            UpdateNode(xmlDoc, baseNodes, "Agent.CollectRemoteRegKeys", Agent_CollectRemoteRegKeys)

            ' Each page layout Boolean is saved as "True" or "False", and each margin as its
            ' decimal digits.
            UpdateNode(xmlDoc, baseNodes, "Page.Landscape", Page_Landscape)
            UpdateNode(xmlDoc, baseNodes, "Page.FitWidthToPages", Page_FitWidthToPages)
            UpdateNode(xmlDoc, baseNodes, "Page.MarginLeft", Page_MarginLeft)
            UpdateNode(xmlDoc, baseNodes, "Page.MarginRight", Page_MarginRight)
            UpdateNode(xmlDoc, baseNodes, "Page.MarginTop", Page_MarginTop)
            UpdateNode(xmlDoc, baseNodes, "Page.MarginBottom", Page_MarginBottom)
            UpdateNode(xmlDoc, baseNodes, "Page.MarginHeader", Page_MarginHeader)
            UpdateNode(xmlDoc, baseNodes, "Page.MarginFooter", Page_MarginFooter)
            UpdateNode(xmlDoc, baseNodes, "Page.PagerSize", Page_PagerSize)
            UpdateNode(xmlDoc, baseNodes, "Page.PaperSource", Page_PaperSource)
            UpdateNode(xmlDoc, baseNodes, "Page.HeaderRequired", Page_HeaderRequired)
            UpdateNode(xmlDoc, baseNodes, "Page.HeaderTextReq", Page_HeaderTextReq)
            UpdateNode(xmlDoc, baseNodes, "Page.HeaderText", Page_HeaderText)
            ' The Infragistics alignments are saved through CInt, so the file holds their integer
            ' values.
            UpdateNode(xmlDoc, baseNodes, "Page.HeaderHAlign", CInt(Page_HeaderHAlign))
            UpdateNode(xmlDoc, baseNodes, "Page.HeaderVAlign", CInt(Page_HeaderVAlign))
            UpdateNode(xmlDoc, baseNodes, "Page.FooterRequired", Page_FooterRequired)
            UpdateNode(xmlDoc, baseNodes, "Page.FooterTextReq", Page_FooterTextReq)
            UpdateNode(xmlDoc, baseNodes, "Page.FooterText", Page_FooterText)
            UpdateNode(xmlDoc, baseNodes, "Page.FooterHAlign", CInt(Page_FooterHAlign))
            UpdateNode(xmlDoc, baseNodes, "Page.FooterVAlign", CInt(Page_FooterVAlign))

            UpdateNode(xmlDoc, baseNodes, "Track.AssetFileMatchChanges", TrackAssetFileMatchChanges)

            UpdateNode(xmlDoc, baseNodes, "Import.ClearAll", Import_ClearAll)
            UpdateNode(xmlDoc, baseNodes, "Import.ClearNumDays", Import_ClearNumDays)
            UpdateNode(xmlDoc, baseNodes, "Changes.ClearAll", Changes_ClearAll)
            UpdateNode(xmlDoc, baseNodes, "Changes.ClearNumDays", Changes_ClearNumDays)

            ' The window geometry is written as held, so the next load restores the same position
            ' and size.
            UpdateNode(xmlDoc, baseNodes, "Console.XPos", Console_XPos)
            UpdateNode(xmlDoc, baseNodes, "Console.YPos", Console_YPos)
            UpdateNode(xmlDoc, baseNodes, "Console.Width", Console_Width)
            UpdateNode(xmlDoc, baseNodes, "Console.Height", Console_Height)

            ' The user names and passwords are written back as the exact strings held.
            UpdateNode(xmlDoc, baseNodes, "AuditAsset.UserNames", AuditAsset_UserNames)
            UpdateNode(xmlDoc, baseNodes, "AuditAsset.Passwords", AuditAsset_Passwords)

            UpdateNode(xmlDoc, baseNodes, "Reg.Name", Reg_Name)
            UpdateNode(xmlDoc, baseNodes, "Reg.Email", Reg_Email)
            UpdateNode(xmlDoc, baseNodes, "Reg.Telephone", Reg_Telephone)
            UpdateNode(xmlDoc, baseNodes, "Reg.Country", Reg_Country)
            ' The integer is converted to digit text by the String parameter.
            UpdateNode(xmlDoc, baseNodes, "Reg.NumberOfComputersToAudit", Reg_NumberOfComputersToAudit)
            UpdateNode(xmlDoc, baseNodes, "Reg.WhereDidYouHearAboutUs", Reg_WhereDidYouHearAboutUs)
            UpdateNode(xmlDoc, baseNodes, "Reg.Organization", Reg_Organization)
            UpdateNode(xmlDoc, baseNodes, "Reg.Address", Reg_Address)
            UpdateNode(xmlDoc, baseNodes, "Reg.CityState", Reg_CityState)
            UpdateNode(xmlDoc, baseNodes, "Reg.ZipPostcode", Reg_ZipPostcode)
            ' Saved as "True" or "False".
            UpdateNode(xmlDoc, baseNodes, "Reg.JoinNewsletterList", Reg_JoinNewsletterList)

            UpdateNode(xmlDoc, baseNodes, "Upgrade.LogFileName", Upgrade_LogFileName)

            ' The last selected tree key is written so the next load can restore it, or an empty
            ' string if none was held.
            UpdateNode(xmlDoc, baseNodes, "Tree.LastSelectedKey", Tree_LastSelectedKey)

            ' FileMode.Truncate needs the file to exist and empties it before writing, so a
            ' shorter document leaves none of the old bytes behind.
            xmlConfig = File.Open(config, FileMode.Truncate)
            ' XmlDocument.Save writes the whole edited document into the truncated stream.
            xmlDoc.Save(xmlConfig)
            xmlConfig.Close()
            xmlConfig = Nothing
            ' Set only after the stream has been written and closed without error.
            SaveUserSettings = True
            Trace.WriteLine(cMyClass & "SaveUserSettings Save complete")
        Catch ex As Exception
            ' Failures while reading, editing or writing are logged here, and the result stays
            ' False.
            Utils.LogError("UserSettings.SaveUserSettings", ex, False)
        Finally
            'clean up any resources
            If xmlConfig IsNot Nothing Then
                ' Only reached with an open stream if an exception came between one of the opens
                ' and its matching close.
                xmlConfig.Close()
                xmlConfig = Nothing
            End If
        End Try


    End Function

    ''' <summary>
    ''' Sets the value attribute of the first child of baseNodes whose key attribute equals
    ''' elementName. When no child matches, it appends a new add element carrying key and value
    ''' attributes to the end of that section. Returns True after either path, or False when an
    ''' exception is caught.
    ''' </summary>
    Private Function UpdateNode(ByRef xmlDoc As Xml.XmlDocument, ByRef baseNodes As Xml.XmlNode, _
               ByRef elementName As String, ByRef value As String) As Boolean
        UpdateNode = False
        Try
            Dim key As String
            Dim node As Xml.XmlNode
            ' Every child is searched in document order. Duplicate keys are possible, and only the
            ' first match is changed.
            For Each node In baseNodes
                'this is the key; a comment or a child without one is skipped
                If node.Attributes Is Nothing OrElse node.Attributes.ItemOf("key") Is Nothing Then Continue For
                key = node.Attributes.ItemOf("key").Value
                If key = elementName Then
                    'existing just set the value
                    node.Attributes.ItemOf("value").Value = value
                    UpdateNode = True
                    ' Stopping at the first match leaves any later duplicate with its old value.
                    Exit For
                End If
            Next
            'if could not find it
            If Not UpdateNode Then
                ' The new element is created in the empty namespace with the name "add", matching
                ' the entries that the search loop reads.
                node = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "add", "")
                ' The key attribute is created on its own and given the element name as its text.
                Dim attribute As Xml.XmlNode = xmlDoc.CreateNode(Xml.XmlNodeType.Attribute, "key", "")
                'the attribute name
                attribute.InnerText = elementName
                ' The value attribute carries the text already converted from the caller's typed
                ' field.
                Dim attribute2 As Xml.XmlNode = xmlDoc.CreateNode(Xml.XmlNodeType.Attribute, "value", "")
                'the attribute value 
                attribute2.InnerText = value
                ' The key is appended before the value, so the new element is written as add key
                ' then value.
                node.Attributes.Append(CType(attribute, Xml.XmlAttribute))
                node.Attributes.Append(CType(attribute2, Xml.XmlAttribute))

                'add this node to the current one
                baseNodes.AppendChild(node)
            End If


            ' Set again here so the new-node path also reports True.
            UpdateNode = True

        Catch ex As Exception
            ' Only the message is traced. The document keeps every change already made by earlier
            ' calls.
            Trace.WriteLine(cMyClass & "UpdateNode Err " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks Name up in idict and returns the stored object. If the lookup yields Nothing or
    ''' throws, for example because idict itself is Nothing, it returns DefaultValue.
    ''' </summary>
    Private Function GetSetting(ByRef idict As IDictionary, ByRef Name As String, ByRef DefaultValue As String) As Object
        GetSetting = Nothing
        Try
            ' Any exception from the lookup is swallowed, so control always reaches the fallback
            ' below.
            GetSetting = idict.Item(Name)
        Catch ex As Exception
        End Try
        ' A stored Nothing is treated the same as a missing key, and the default string is
        ' returned.
        If GetSetting Is Nothing Then GetSetting = DefaultValue
    End Function

#End Region 'Running Reading

End Module
