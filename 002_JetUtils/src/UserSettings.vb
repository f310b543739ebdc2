Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Xml

Module UserSettings

    Const cMyClass As String = "UserSettings."

    ''' <summary>
    ''' Full path of the trace log, built by LoadUserSettings; it stays Nothing when the
    ''' configuration gives no Trace.FileName value.
    ''' </summary>
    Public g_TraceFile As String = Nothing
    ''' <summary>
    ''' Loaded from the Trace.TraceLevel key and written back by SaveUserSettings as its integer
    ''' text.
    ''' </summary>
    Public TraceLevel As System.Diagnostics.TraceLevel

    ' ----------------------------------------------------
    ' Function Name: LoadUserSettings
    ' Description: This routine have to read the config file
    '              and read the stored setting for the current user
    '
    ' Returns: True - ok else ERROR
    '
    ' ----------------------------------------------------
    Public Function LoadUserSettings() As Boolean

        ' Declared outside the inner Try so the Finally block can close the stream if loading
        ' fails after the file was opened.
        Dim fileCfg As FileStream = Nothing
        Dim bRet As Boolean = False

        Try

            Dim sFullCfgName As String = CR.CR.GetConfigFile()
            If sFullCfgName Is Nothing Then
                ' Leaves with bRet still False; the Finally block still runs.
                Exit Try
            End If

            Dim baseNodes As XmlNode
            Dim xmlDoc As XmlDocument
            Dim value As String
            Dim elementName As String

            Try
                xmlDoc = New XmlDocument()

                ' The document is read in full and the stream closed at once, so the file is
                ' not held open afterwards.
                fileCfg = File.OpenRead(sFullCfgName)
                xmlDoc.Load(fileCfg)
                fileCfg.Close()
                fileCfg = Nothing

                ' Item returns the first child element with that name, or Nothing if there is
                ' none, so each level is checked before going one level deeper.
                baseNodes = xmlDoc.Item("configuration")
                If baseNodes Is Nothing Then
                    Trace.WriteLine("UserSettings.LoadUserSettings No 'configuration' section in configuration file !!")
                    Exit Try
                End If
                baseNodes = baseNodes.Item("galnoFen")
                If baseNodes Is Nothing Then
                    Trace.WriteLine("UserSettings.LoadUserSettings No 'galnoFen' section in configuration file !!")
                    Exit Try
                End If

                elementName = "Trace.FileName"
                value = CStr(CR.CR.GetConfigNode(xmlDoc, baseNodes, elementName))
                If value Is Nothing Then
                    g_TraceFile = Nothing
                Else
                    ' Only the bare file name of the configured value is kept and placed in
                    ' g_AppDataRoot with a .log extension, so "C:\Temp\app.txt" becomes
                    ' g_AppDataRoot & "\app.log".
                    g_TraceFile = g_AppDataRoot & "\" & Path.GetFileNameWithoutExtension(value) & ".log"
                End If

                elementName = "Trace.TraceLevel"
                ' The text goes through CInt and is cast to the enum: "1" gives
                ' TraceLevel.Error and "4" gives Verbose. A non-numeric value throws, the
                ' Catch below handles it and the function returns False, though g_TraceFile
                ' has already been set.
                TraceLevel = CType(CInt(CR.CR.GetConfigNode(xmlDoc, baseNodes, elementName, "1")), System.Diagnostics.TraceLevel)

                bRet = True

            Catch ex As Exception
                Trace.WriteLine("UserSettings.LoadUserSettings Err " & ex.Message)
            End Try

        Finally
            If fileCfg IsNot Nothing Then
                fileCfg.Close()
                fileCfg = Nothing
            End If
        End Try
        ' True only when both settings were read; a missing file name, a missing section or
        ' any exception gives False, with the reason written to Trace.
        Return bRet
    End Function

    ' ----------------------------------------------------
    ' Function Name: SaveUserSettings
    ' Description: This routine have to save the current user config settings
    '              that are global not related to the user
    '
    ' Returns: True - ok else ERROR
    '
    ' ----------------------------------------------------
    Public Function SaveUserSettings() As Boolean

        Dim fileCfg As FileStream = Nothing
        Dim bRet As Boolean = False

        Try
            Dim sFullCfgName As String
            Dim xmlDoc As XmlDocument
            Dim baseNodes As XmlNode

            Try
                sFullCfgName = CR.CR.GetConfigFile()
                If sFullCfgName Is Nothing Then
                    Exit Try
                End If

                Trace.WriteLine("UserSettings.SaveUserSettings Save to '" & sFullCfgName & "'")

                xmlDoc = New XmlDocument()

                ' The whole file is loaded and its stream closed before it is reopened for
                ' writing, because the same file is both the source and the target.
                fileCfg = File.OpenRead(sFullCfgName)
                xmlDoc.Load(fileCfg)
                fileCfg.Close()
                fileCfg = Nothing

                baseNodes = xmlDoc.Item("configuration")
                If baseNodes Is Nothing Then
                    Trace.WriteLine("No 'configuration' section in configuration file !!")
                    Exit Try
                End If

                baseNodes = baseNodes.Item("galnoFen")
                If baseNodes Is Nothing Then
                    Trace.WriteLine("No 'galnoFen' section in configuration file !!")
                    Exit Try
                End If


                ' Each call either overwrites the value attribute of a matching entry or
                ' appends a new one, so missing keys are created on save.
                ' Trace.FileName holds the console's full path; JetUtils only reads its base name,
                ' so it is left as stored.
                ' CStr of an enum gives its numeric text, so TraceLevel.Error is stored as
                ' "1", which is the form the CInt parse in LoadUserSettings expects.
                UpdateNode(xmlDoc, baseNodes, "Trace.TraceLevel", CStr(UserSettings.TraceLevel))

                ' FileMode.Truncate empties the existing file before the save; if the file no
                ' longer exists it throws, and the Catch below handles it.
                fileCfg = File.Open(sFullCfgName, FileMode.Truncate)
                xmlDoc.Save(fileCfg)
                fileCfg.Close()
                fileCfg = Nothing

                bRet = True
            Catch ex As Exception
                Trace.WriteLine("UserSettings.SaveUserSettings Err " & ex.Message)
            End Try

        Finally
            ' Reached with an open stream only when an exception came between opening and
            ' closing the file.
            If fileCfg IsNot Nothing Then
                fileCfg.Close()
                fileCfg = Nothing
            End If
        End Try

        Return bRet

    End Function

    ' ----------------------------------------------------
    ' Function Name: UpdateNode
    ' Description: This routine have to add or modify an setting keu if not found
    '              into the xml tree
    ' Parameters: 
    '              xmlDoc As XmlDocument
    '              baseNodes As XmlNode
    '              elementName As String
    '              value As String
    '
    ' Returns: True - ok else ERROR
    '
    ' ----------------------------------------------------
    Private Function UpdateNode(ByRef xmlDoc As XmlDocument, ByRef baseNodes As XmlNode, ByRef elementName As String, ByRef value As String) As Boolean

        Dim bRet As Boolean = False

        Dim bFound As Boolean
        Dim xmlNode As XmlNode
        Dim _name As String

        Try
            bFound = False
            ' Walks only the direct children of the section and compares their key attribute;
            ' the loop stops at the first match, so any later entry with the same key keeps
            ' its old value.
            For Each xmlNode In baseNodes
                ' A child without a key attribute, or a node with no attributes such as a
                ' comment, is skipped.
                _name = Nothing
                If xmlNode.Attributes IsNot Nothing AndAlso xmlNode.Attributes.ItemOf("key") IsNot Nothing Then
                    _name = xmlNode.Attributes.ItemOf("key").Value
                End If
                If _name = elementName Then
                    xmlNode.Attributes.ItemOf("value").Value = value
                    bFound = True
                    Exit For
                End If
            Next

            If bFound = False Then
                ' Attribute not found - need to add it
                xmlNode = xmlDoc.CreateNode(XmlNodeType.Element, "add", "")
                Dim xmlAttributeKey As XmlNode = xmlDoc.CreateNode(XmlNodeType.Attribute, "key", "")
                xmlAttributeKey.InnerText = elementName
                Dim xmlAttributeValue As XmlNode = xmlDoc.CreateNode(XmlNodeType.Attribute, "value", "")
                xmlAttributeValue.InnerText = value
                xmlNode.Attributes.Append(CType(xmlAttributeKey, XmlAttribute))
                xmlNode.Attributes.Append(CType(xmlAttributeValue, XmlAttribute))
                ' Appended after the existing children of the section.
                baseNodes.AppendChild(xmlNode)
            End If

            bRet = True
        Catch ex As Exception
            Trace.WriteLine("UserSettings.UpdateNode Err " & ex.Message)
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Looks up Name in idict; any exception from the lookup is swallowed, so a missing key, a
    ''' failing lookup or a stored Nothing all return DefaultValue, which may itself be Nothing.
    ''' </summary>
    Private Function GetSetting(ByRef idict As System.Collections.IDictionary, ByRef Name As String, ByRef DefaultValue As String) As Object
        Dim oRet As Object = Nothing
        Try
            oRet = idict.Item(Name)
        Catch ex As Exception
        End Try

        If oRet Is Nothing Then
            oRet = DefaultValue
        End If

        Return oRet
    End Function 'GetSetting

End Module
