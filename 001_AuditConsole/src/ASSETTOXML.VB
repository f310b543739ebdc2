Option Strict On
Option Explicit On 

Imports System.IO
Imports CommonRoutines
Imports System.Xml

Public Class AssetToXMLEventArgs
    Inherits EventArgs

    Public Readonly MaxProgress As Integer
    Public Readonly Progress As Integer

    Public Sub New(ByVal mMaxProgress As Integer, ByVal mProgress As Integer)
        MaxProgress = mMaxProgress
        Progress = mProgress
    End Sub

End Class

Public Class AssetToXML

    Const cMyClass As String = "AssetToXML."

    Private m_db As DBAccess
    Private m_AID As Integer
    Private m_FileName As String
    Private m_MemStream As MemoryStream ' Make m_MemStream and m_FileName mutually exclusive

    Private m_Running As Boolean
    Private m_cb As AssetToXMLComplete
    Private m_Abort As Boolean = False
    Private m_Status As String
    Private m_Report As String
    Public Event StatChanged As AssetToXMLEventHandler

    ' File
    Public Sub New(ByVal Database As DBAccess, ByVal AID As Integer, ByVal FileName As String, ByVal CallBack As AssetToXMLComplete)
        m_db = Database
        m_AID = AID
        m_FileName = FileName
        m_MemStream = Nothing
        m_cb = CallBack
        m_Running = False
    End Sub

    ' MemoryStream
    Public Sub New(ByVal Database As DBAccess, ByVal AID As Integer, ByRef MemStream As MemoryStream, ByVal CallBack As AssetToXMLComplete)
        m_db = Database
        m_AID = AID
        m_FileName = Nothing
        m_MemStream = MemStream
        m_cb = CallBack
        m_Running = False
    End Sub

    Public WriteOnly Property Abort() As Boolean
        Set(ByVal Value As Boolean)
            m_Abort = Value
        End Set
    End Property

    Public WriteOnly Property CallWhenComplete() As AssetToXMLComplete
        Set(ByVal Value As AssetToXMLComplete)
            m_cb = Value
        End Set
    End Property

    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return (m_Running)
        End Get
    End Property

    Public WriteOnly Property DataBase() As DBAccess
        Set(ByVal Value As DBAccess)
            m_db = Value
        End Set
    End Property

    Public Property AID() As Integer
        Get
            Return m_AID
        End Get
        Set(ByVal Value As Integer)
            m_AID = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal Value As String)
            m_FileName = Value
            m_MemStream = Nothing
        End Set
    End Property


    Public ReadOnly Property Status() As String
        Get
            Return m_Status
        End Get
    End Property

    Public ReadOnly Property Report() As String
        Get
            Return m_Report
        End Get
    End Property

    Public Sub GenerateAgentData()
        Dim DT As New DataTable
        Dim row As DataRow
        Dim sql As String
        Dim AssetType As String
        Dim sw As StreamWriter
        sw = Nothing
        m_Status = ""

        ' Check Inputs
        If m_cb Is Nothing Then
            Trace.WriteLine(cMyClass & "GenerateAgentData CallBack not set")
            Exit Sub
        End If

        If m_FileName Is Nothing AndAlso (m_MemStream Is Nothing) Then
            Trace.WriteLine(cMyClass & "GenerateAgentData FileName/MemStream not set")
            m_cb("FileName/MemStream not set")
            Exit Sub
        End If

        If m_db Is Nothing Then
            Trace.WriteLine(cMyClass & "GenerateAgentData DataBase not set")
            m_cb("DataBase not set")
            Exit Sub
        End If

        ' Start Processing
        Trace.WriteLine(cMyClass & "GenerateAgentData AID " & AID)
        Try
            Dim Num As String
            Dim MaxProgress As Integer
            Dim IncProgress As Integer

            m_Running = True
            sql = "SELECT count(*) FROM Asset WHERE AID = " & AID
            Num = m_db.ExecuteScalar(sql)
            If Num <> "1" Then
                Trace.WriteLine(cMyClass & "GenerateAgentData Must be one only (" & Num & ")")
                m_Status = "Not Found"
                Exit Try
            End If

            If m_FileName IsNot Nothing Then
                sw = New StreamWriter(m_FileName, False)
            Else
                sw = New StreamWriter(m_MemStream)
            End If

            'Get all columns in the asset for all relevant tables
            sql = "SELECT TableName " & _
                "FROM ctlAssetTableMap " & _
                "WHERE AssetType = 'Common' " & _
                "OR AssetType IN " & _
                "(SELECT AssetType " & _
                "FROM Asset " & _
                "WHERE AID = " & AID & ")"

            m_db.FillDataTable(sql, DT)

            MaxProgress = DT.Rows.Count
            IncProgress = 0

            sql = "SELECT AssetType FROM Asset WHERE AID = " & AID
            AssetType = m_db.ExecuteScalar(sql)

            sw.WriteLine("<?xml version=""1.0"" ?>")
            sw.WriteLine("<galnoFen>")
            sw.WriteLine("<Header>")
            sw.WriteLine("<Copyright>Fabrikam Software 2005  All Rights Reserved </Copyright>")
            sw.WriteLine("<VersionId>galnoFen v7.3</VersionId>")
            sw.WriteLine("<ReleaseId>7. 3. 0. 0</ReleaseId>")
            sw.WriteLine("<AccountReference>" & UserSettings.Licence & "</AccountReference>")
            sw.WriteLine("</Header>")

            sw.WriteLine("<Source>AuditConsole</Source>")
            'Version must correpond with what iAssets expects
            sw.WriteLine("<Version>" & Application.ProductVersion & "</Version>")

            sw.WriteLine("<AuditMachine>")
            'Hardware
            sw.WriteLine("<HardwareAudit Audit='1'>")
            For Each row In DT.Rows
                Dim args As AssetToXMLEventArgs
                args = New AssetToXMLEventArgs(MaxProgress, IncProgress)
                RaiseEvent StatChanged(Me, args)
                If m_Abort Then
                    Trace.WriteLine(cMyClass & "GenerateAgentData Abort requested")
                    m_Status = "Abort requested"
                    Exit Try
                End If

                IncProgress += 1

                Dim ok As Boolean
                ok = False
                Select Case CStr(row(0)).ToUpper
                    Case "ASSET"
                    Case "WIN32DRIVESSUMMARY" ' Disk Drives
                    Case "WIN32FILEMATCH"
                    Case "WIN32FILESFOUND"
                    Case "WIN32_REGISTEREDPACKAGE"
                    Case "CHANGES" ' Changes to Instd Packages
                    Case "WIN32_ANTISPYWAREPRODUCT" 'Security
                    Case "WIN32_ANTIVIRUSPRODUCT" 'Security
                    Case "WIN32_FIREWALLPRODUCT" 'Security
                    Case "WIN32_WINDOWSFIREWALL" 'Security
                    Case "WIN32_WINDOWSAUTOUPDATE" 'Security
                    Case "WIN32_USERACCOUNT" ' Local users
                    Case Else
                        ok = True
                End Select

                If ok Then
                    TableToXML(CStr(row(0)), sw, AssetType)
                End If
            Next
            sw.WriteLine("</HardwareAudit>")

            'software
            sw.WriteLine("<SoftwareAudit>")
            TableToXML("Win32FilesFound", sw, AssetType)
            TableToXML("Win32_RegisteredPackage", sw, AssetType)
            sw.WriteLine("</SoftwareAudit>")

            'Security
            sw.WriteLine("<SecurityAudit>")
            TableToXML("Win32_AntispywareProduct", sw, AssetType)
            TableToXML("Win32_AntivirusProduct", sw, AssetType)
            TableToXML("Win32_FirewallProduct", sw, AssetType)
            TableToXML("Win32_WindowsAutoUpdate", sw, AssetType)
            TableToXML("Win32_WindowsFirewall", sw, AssetType)
            sw.WriteLine("</SecurityAudit>")

            sw.WriteLine("</AuditMachine>")
            sw.WriteLine("</galnoFen>")

            sw.Flush()
            If (m_FileName IsNot Nothing) Then
                sw.Close()
                sw = Nothing
            End If

            Trace.WriteLine(cMyClass & "GenerateAgentData AID " & AID & " SUCCESS")
        Catch ex As Exception
            m_Status = ex.Message
            Trace.WriteLine(cMyClass & "GenerateAgentData AID " & AID & " FAILED " & ex.Message)
        Finally
            If Not (m_FileName Is Nothing) AndAlso Not (sw Is Nothing) Then
                sw.Flush()
                sw.Close()
            End If
            m_Running = False
        End Try

        Trace.WriteLine(cMyClass & "GenerateAgentData Complete")
        m_cb(m_Status)
    End Sub

    Public Sub GenerateReportData()
        Dim DT As New DataTable
        Dim row As DataRow
        Dim sql As String
        Dim AssetType As String
        Dim sw As StreamWriter
        sw = Nothing
        m_Report = ""
        m_Status = ""

        ' Check Inputs
        If m_cb Is Nothing Then
            Trace.WriteLine(cMyClass & "GenerateReportData CallBack not set")
            Exit Sub
        End If

        If m_FileName Is Nothing AndAlso (m_MemStream Is Nothing) Then
            Trace.WriteLine(cMyClass & "GenerateReportData FileName/MemStream not set")
            m_cb.Invoke("FileName/MemStream not set")
            Exit Sub
        End If

        If m_db Is Nothing Then
            Trace.WriteLine(cMyClass & "GenerateReportData DataBase not set")
            m_cb.Invoke("DataBase not set")
            Exit Sub
        End If

        ' Start Processing
        Trace.WriteLine(cMyClass & "GenerateReportData AID " & AID)
        Try
            Dim Num As String
            Dim MaxProgress As Integer
            Dim IncProgress As Integer

            m_Running = True
            sql = "SELECT count(*) FROM Asset WHERE AID = " & AID
            Num = m_db.ExecuteScalar(sql)
            If Num <> "1" Then
                Trace.WriteLine(cMyClass & "GenerateReportData Must be one only (" & Num & ")")
                m_Status = "Not Found"
                Exit Try
            End If

            If m_FileName IsNot Nothing Then
                sw = New StreamWriter(m_FileName, False)
            Else
                sw = New StreamWriter(m_MemStream)
            End If

            Dim AssetID As String
            Dim DTTemp As DataTable
            DTTemp = New DataTable
            sql = "SELECT AssetType, AssetID FROM Asset WHERE AID = " & AID
            m_db.FillDataTable(sql, DTTemp)
            If DTTemp.Rows.Count <> 1 Then
                Trace.WriteLine(cMyClass & "GenerateReportData Failed to get AssetType " & AID)
                Exit Try
            End If

            Const cAssetType As String = "AssetType"
            Const cAssetID As String = "AssetID"

            AssetType = GetRowString(DTTemp.Rows(0), cAssetType)
            AssetID = GetRowString(DTTemp.Rows(0), cAssetID)

            m_Report &= "##CAPTION#" & vbNewLine
            m_Report &= AssetID & vbNewLine

            sw.WriteLine("<?xml version=""1.0"" ?>")
            sw.WriteLine("<galnoFen>")

            'Get all columns in the asset for all relevant tables
            sql = "SELECT TableName " & _
                "FROM ctlAssetTableMap " & _
                "WHERE AssetType = 'Common' " & _
                "OR AssetType IN " & _
                "(SELECT AssetType " & _
                "FROM Asset " & _
                "WHERE AID = " & AID & ")"

            m_db.FillDataTable(sql, DT)

            MaxProgress = DT.Rows.Count
            IncProgress = 0

            'Harware
            For Each row In DT.Rows
                Dim args As AssetToXMLEventArgs
                args = New AssetToXMLEventArgs(MaxProgress, IncProgress)
                RaiseEvent StatChanged(Me, args)
                If m_Abort Then
                    Trace.WriteLine(cMyClass & "GenerateReportData Abort requested")
                    m_Status = "Abort requested"
                    Exit Try
                End If

                IncProgress += 1

                Dim OK As Boolean
                Dim Caption As String
                Dim ByField As String
                Dim t As String

                OK = True
                Caption = ""
                t = CStr(row(0))
                ByField = Nothing
                Select Case t.ToUpper
                    Case "WIN32_OPERATINGSYSTEM"
                        Caption = "Operating system"
                    Case "WIN32_COMPUTERSYSTEM"
                        Caption = "Computer system"
                    Case "WIN32_COMPUTERSYSTEMPRODUCT"
                        Caption = "Computer system product"
                    Case "WIN32_PROCESSOR"
                        Caption = "Processor"
                    Case "WIN32_LOGICALMEMORYCONFIGURATION"
                        Caption = "Logical memory configuration"
                    Case "WIN32_DISKDRIVE"
                        Caption = "Disk drive"
                    Case "WIN32_VIDEOCONTROLLER"
                        Caption = "Video controller"
                    Case "WIN32_NETINFO"
                        Caption = "Network information"
                    Case "WIN32_PRINTER"
                        Caption = "Printers"
                    ' Software
                    Case "WIN32_REGISTEREDPACKAGE"
                        ByField = "RegisteredName"
                        Caption = "Software - registry"
                    Case Else
                        OK = False
                End Select

                If t.ToUpper = "WIN32FILEMATCH" Then
                ElseIf OK Then
                    Dim FieldList As ArrayList
                    FieldList = New ArrayList
                    TableToXML(t, sw, AssetType, FieldList, ByField)
                    m_Report &= "##TITLE#" & vbNewLine
                    m_Report &= Caption & vbNewLine

                    m_Report &= "##SQL#" & vbNewLine
                    m_Report &= "SELECT "
                    If FieldList.Count = 0 Then
                        m_Report &= "*"
                    Else
                        Dim i As Integer
                        Dim S As String
                        i = 0
                        For Each S In FieldList
                            If i > 0 Then
                                m_Report &= ","
                            End If

                            m_Report &= t & ".[" & S & "]"
                            i += 1
                        Next
                    End If

                    m_Report &= " FROM " & t & " WHERE AID = " & AID & vbNewLine
                    If ByField IsNot Nothing Then
                        m_Report &= "ORDER BY " & ByField & vbNewLine
                    End If
                End If
            Next

            sw.WriteLine("</galnoFen>")

            sw.Flush()
            If (m_FileName IsNot Nothing) Then
                sw.Close()
                sw = Nothing
            End If

            If (m_Report.IndexOf("##SQL#") < 0) Then
                Trace.WriteLine(cMyClass & "GenerateReportData No Data found !!")
                m_Report = ""
            End If

            Trace.WriteLine(cMyClass & "GenerateReportData AID " & AID & " SUCCESS")
        Catch ex As Exception
            m_Status = ex.Message
            LogError(cMyClass & "GenerateReportData AID " & AID & " FAILED", ex, False)
        Finally
            If (m_FileName IsNot Nothing) AndAlso (sw IsNot Nothing) Then
                sw.Flush()
                sw.Close()
            End If
            m_Running = False
        End Try

        Trace.WriteLine(cMyClass & "GenerateReportData Complete")
        m_cb.Invoke(m_Status)
    End Sub

    Private Sub TableToXML(ByVal TableName As String, ByRef sw As System.IO.StreamWriter, ByVal AssetType As String, Optional ByRef FieldList As ArrayList = Nothing, Optional ByVal SortOrder As String = Nothing)
        Dim SQL As String
        Dim DT As DataTable
        Dim row As DataRow
        Dim col As DataColumn
        Dim r As Integer
        Dim IsAdmin As Boolean

        Trace.WriteLine(cMyClass & "TableToXML TableName")
        SQL = "SELECT * FROM " & TableName & " WHERE AID = " & AID
        DT = New DataTable
        IsAdmin = False

        Try
            Dim c As String, d As String, v As String, a As String, AssetID As String
            If SortOrder IsNot Nothing Then
                SQL &= " ORDER BY " & SortOrder
            End If

            m_db.FillDataTable(SQL, DT)
            If DT.Rows.Count > 0 Then
                If TableName.ToUpper = "ADMIN" Then
                    IsAdmin = True
                End If

                Select Case TableName.ToUpper
                    Case "WIN32FILESFOUND"
                        ' Write out a row
                        r = 0
                        For Each row In DT.Rows
                            r += 1
                            sw.WriteLine(" <" & TableName & " id=""Row_" & r & """>")
                            For Each col In DT.Columns
                                c = col.ColumnName
                                Select Case c.ToUpper
                                    Case "AID", "WIN32FILESFOUNDPAID", "WIN32FILESFOUNDCOMMON", "WIN32FOUNDFILEFLAGS", "WIN32FILESFOUNDFILESCHANGED", "ROWID", "WIN32FILESFOUNDIDENTIFYING"
                                    Case Else
                                        ' Build the field list if it is required
                                        If (r = 1) AndAlso (FieldList IsNot Nothing) Then
                                            ' Only need to do this for one row
                                            FieldList.Add(c)
                                        End If

                                        ' Create the data
                                        d = Convert.ToString(row(c))
                                        d = MyEncode(d)
                                        sw.WriteLine("  <" & c & ">" & d & "</" & c & ">")
                                End Select
                            Next
                            sw.WriteLine(" </" & TableName & ">")
                        Next
                    Case Else
                        ' Write out a row
                        r = 0
                        For Each row In DT.Rows
                            r += 1
                            sw.WriteLine(" <" & TableName & " id=""Row_" & r & """>")
                            If IsAdmin Then
                                sw.WriteLine("  <AssetType>" & AssetType & "</AssetType>")
                            End If
                            For Each col In DT.Columns
                                v = col.ColumnName
                                Select Case v.ToUpper
                                    Case "AID", "ROWID", "CHANGEDDATE"
                                    Case Else
                                        ' Build the field list if it is required
                                        If (r = 1) AndAlso (FieldList IsNot Nothing) Then
                                            ' Only need to do this for one row
                                            FieldList.Add(v)
                                        End If

                                        ' Create the data
                                        ' Dates go out in the agent's own format, which the import reads back in any culture
                                        If TypeOf row(v) Is DateTime Then
                                            a = Utils.DateTimeToAgentFormat(CDate(row(v)))
                                        Else
                                            a = Convert.ToString(row(v))
                                        End If
                                        If IsAdmin AndAlso v.ToUpper = "ASSETID" Then
                                            If a Is Nothing OrElse a.Length = 0 Then
                                                a = m_db.ExecuteScalar("SELECT AssetID FROM Asset WHERE AID = " & AID)
                                            End If
                                        End If
                                        a = MyEncode(a)
                                        sw.WriteLine("  <" & v & ">" & a & "</" & v & ">")
                                End Select
                            Next
                            sw.WriteLine(" </" & TableName & ">")
                        Next
                End Select
            Else
                ' Must still show the assettype when there are no rows as iAssets needs it
                If (TableName.ToUpper = "ADMIN") Then
                    AssetID = m_db.ExecuteScalar("SELECT AssetID FROM Asset WHERE AID = " & AID)
                    sw.WriteLine(" <Admin id=""Row_0"">")
                    sw.WriteLine("  <AssetType>" & AssetType & "</AssetType>")
                    sw.WriteLine("  <AssetID>" & AssetID & "</AssetID>")
                    sw.WriteLine(" </Admin>")
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "TableToXML Err " & ex.Message)
        End Try
    End Sub

    Private Function MyEncode(ByVal Input As String) As String

        Input = Input.Replace("&", " ")
        Input = Input.Replace(">", " ")
        Input = Input.Replace("<", " ")
        Input = Input.Replace(ChrW(160), " ")

        Dim s As String
        s = Input

        Return (s)
    End Function

End Class
