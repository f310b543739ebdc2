Imports System.Reflection
Imports System.IO
''' <summary>
''' Dialog that reads a licence file chosen by the user, decodes it, dates its expiry against this
''' assembly's build time and, when accepted, saves the raw licence text to UserSettings.Licence and
''' returns OK.
''' </summary>
Public Class frmLicence
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix for every Trace and LogError message raised by this form, so log lines can be traced
    ''' back to their handler.
    ''' </summary>
    Private Const cMyClass As String = "frmLicense."

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Cancel tells the caller that no licence was stored.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Trace.WriteLine(cMyClass & "btnClose_Click")
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Update is only usable while the path box holds text; the designer starts it disabled, so it
    ''' wakes up as soon as a path is typed or picked with Browse.
    ''' </summary>
    Private Sub txtLicencePath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicencePath.TextChanged
        If txtLicencePath.TextLength > 0 Then
            btnUpdate.Enabled = True
        Else
            btnUpdate.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the build time stamped into this assembly's own PE file, used as the date a licence
    ''' must outlast.
    ''' </summary>
    Function RetrieveLinkerTimestamp() As Date
        Dim strFilePath As String
        Dim s As Stream = Nothing
        Dim buffer(2047) As Byte
        Dim i, j As Integer
        strFilePath = System.Reflection.Assembly.GetExecutingAssembly().Location
        Try
            s = New FileStream(strFilePath, FileMode.Open, FileAccess.Read)
            ' Only the first 2048 bytes are read, so the PE header must begin inside them or the
            ' lookups below go out of range and throw.
            s.Read(buffer, 0, 2048)
        Finally
            If Not (s Is Nothing) Then
                s.Close()
            End If
        End Try
        ' Offset 60 of the DOS header holds the file offset of the PE signature; the COFF
        ' TimeDateStamp sits 8 bytes past it, as seconds since 1 January 1970 UTC.
        i = BitConverter.ToInt32(buffer, 60)
        j = BitConverter.ToInt32(buffer, i + 8)
        RetrieveLinkerTimestamp = New Date(1970, 1, 1, 0, 0, 0)
        RetrieveLinkerTimestamp = RetrieveLinkerTimestamp.AddSeconds(j)
        ' Only the whole-hour part of the local UTC offset is added, so a +5:30 zone shifts the
        ' stamp by 5 hours.
        RetrieveLinkerTimestamp = RetrieveLinkerTimestamp.AddHours(System.TimeZone.CurrentTimeZone.GetUtcOffset(RetrieveLinkerTimestamp).Hours)

    End Function

    ''' <summary>
    ''' Reads, decodes and dates the licence; any exception in the steps below is caught and passed
    ''' to LogError, and the dialog stays open.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            Dim sLicence As String
            Dim clsDecode As Licence.Decode
            Dim sErrorMessage As String
            Dim oStreamReader As StreamReader
            Dim MyForm As frmShowMessage
            Dim sCreationDate As String
            Dim iDay, iMonth, iYear As Int32
            Dim sExpiryDate, sLicCount, sPostCode, sLicensor As String
            Dim dExpiry, dLinker As Date

            If IO.File.Exists(txtLicencePath.Text) Then
                oStreamReader = New StreamReader(txtLicencePath.Text)
                sLicence = oStreamReader.ReadToEnd()
                oStreamReader.Close()
                oStreamReader = Nothing
                clsDecode = New Licence.Decode
                sErrorMessage = clsDecode.DecodeLicence(sLicence)

                ' A non-empty message from DecodeLicence means the text could not be decoded;
                ' nothing is saved.
                If sErrorMessage.Length > 0 Then
                    Trace.WriteLine(cMyClass & "btnUpdate_Click Can't decode licence, " & sErrorMessage)

                    MyForm = New frmShowMessage
                    MyForm.Text = "Update licence"
                    MyForm.Message = "Invalid licence code !"
                    MyForm.ShowDialog(Me)
                    Exit Sub
                Else
                    sLicensor = clsDecode.LicenceDetail.Licensor
                    sPostCode = clsDecode.LicenceDetail.Postcode
                    sLicCount = clsDecode.LicenceDetail.LicenceCount
                    sExpiryDate = clsDecode.LicenceDetail.ExpiryDate
                    sCreationDate = clsDecode.LicenceDetail.CreationDate
                    ' A six-character expiry is an absolute YYMMDD date, so "250630" gives 30 June
                    ' 2025; a bad date or one before 20 May 2005 sets sErrorMessage.
                    If sExpiryDate.Trim.Length = 6 Then
                        iYear = sExpiryDate.Substring(0, 2)
                        iMonth = sExpiryDate.Substring(2, 2)
                        iDay = sExpiryDate.Substring(4, 2)
                        Try
                            dExpiry = New Date(2000 + iYear, iMonth, iDay)
                            If dExpiry < New Date(2005, 5, 20) Then
                                sErrorMessage = "Invalid date"
                            End If
                        Catch oError As Exception
                            sErrorMessage = "Invalid date"
                        End Try
                    Else
                        'Hangover licence
                        iYear = sCreationDate.Substring(0, 2)
                        iMonth = sCreationDate.Substring(2, 2)
                        iDay = sCreationDate.Substring(4, 2)
                        dExpiry = New Date(2000 + iYear, iMonth, iDay).AddDays(Int32.Parse(sExpiryDate))
                    End If

                    dLinker = RetrieveLinkerTimestamp()
                    ' A licence counts as expired when it ran out before this build was made, not
                    ' when it runs out before today.
                    If dExpiry < dLinker Then
                        MyForm = New frmShowMessage
                        MyForm.Text = "Update licence"
                        MyForm.Message = ("Your licence/support has expired." & vbCrLf & vbCrLf & _
                                "If you continue to use this version it will be limited to 10 nodes.")
                        MyForm.ShowDialog(Me)
                        ' An expired licence still closes the dialog with OK but is not saved,
                        ' after warning that use is limited to 10 nodes.
                        Me.DialogResult = DialogResult.OK
                        Me.Hide()
                        Trace.WriteLine(cMyClass & "btnUpdate_Click Expired licence/support '" & txtLicencePath.Text & "'")
                        Exit Sub
                    Else
                        Trace.WriteLine(cMyClass & "btnUpdate_Click Good licence '" & txtLicencePath.Text & "'")
                        ' A demo licence is only accepted when CreateDemoKey returns True;
                        ' otherwise the user is told it was already used and the dialog stays
                        ' open.
                        If sPostCode.Trim = "DEMO" Then
                            If CreateDemoKey() Then
                                UserSettings.Licence = sLicence
                                Me.DialogResult = DialogResult.OK
                                Me.Hide()
                            Else
                                MyForm = New frmShowMessage
                                MyForm.Text = "Update licence"
                                MyForm.Message = ("Demonstration license has already been used")
                                MyForm.ShowDialog(Me)
                            End If
                        Else
                            UserSettings.Licence = sLicence
                            Me.DialogResult = DialogResult.OK
                            Me.Hide()
                        End If
                    End If
                End If

            Else
                ' A path that does not exist keeps the dialog open so the user can browse again.
                MyForm = New frmShowMessage
                MyForm.Text = "Update licence"
                MyForm.Message = ("Unable to locate the entered licence file." & vbCrLf & vbCrLf & _
                        "Please browse to the file and try again.")
                MyForm.ShowDialog(Me)
            End If

        Catch exError As Exception
            LogError(cMyClass & "btnUpdate_Click", exError, False)


        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch exError As Exception
            LogError(cMyClass & "btnHelp_Click", exError, False)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is set on the form, so F1 reaches this handler even while a child control has
    ''' focus.
    ''' </summary>
    Private Sub frmLicence_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)

            Catch exError As Exception
                LogError(cMyClass & "frmLicence_KeyDown", exError, False)
            End Try
        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Only a confirmed pick replaces the path; the TextChanged handler then enables Update.
        If dlgOpenLicenceFile.ShowDialog = DialogResult.OK Then
            txtLicencePath.Text = dlgOpenLicenceFile.FileName
        End If
    End Sub
End Class
