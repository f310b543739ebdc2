Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports LicDecode
Imports System.Data
Partial Public Class frmSplashScreen
    Inherits System.Windows.Forms.Form
    Private Const cMyClass As String = "frmSplashScreen."
    ''' <summary>
    ''' Has to be assigned before the form loads. If it is Nothing, the call to IsDBOpen throws
    ''' inside the inner Try, so only the database version lookup is skipped.
    ''' </summary>
    Public db As DBAccess

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Fills the version header and the licence panel, then decides whether to show the red expiry
    ''' warning. Any exception not caught by an inner Try lands in the outer Catch, and every label
    ''' not yet filled keeps its designer default.
    ''' </summary>
    Private Sub frmSplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            lblConsoleVersion.Text = "Console " + Application.ProductVersion
            ' Placeholder text that stays in place unless the ctlDBVersion query returns exactly
            ' one row.
            lblDatabaseVersion.Text = "Database ?.?.? "
            lblDatabaseVersion.Visible = False
            ' A separate Try so that a failed version query only writes a trace line and licence
            ' decoding still runs.
            Try
                If db.IsDBOpen() Then
                    ' Get the database version
                    Dim dbVer As DataTable = New DataTable()
                    db.FillDataTable("SELECT Major, Minor, Revision FROM ctlDBVersion", dbVer)
                    ' Zero rows or several rows leave the placeholder text; only a single-row
                    ' table is treated as a definite version.
                    If dbVer.Rows.Count = 1 Then
                        Dim r As DataRow = dbVer.Rows(0)
                        ' Each column is converted to text, so a row of 3, 1, 7 is shown as
                        ' "Database 3.1.7".
                        lblDatabaseVersion.Text = "Database " + CType(r(0), String) _
                        + "." + CType(r(1), String) _
                        + "." + CType(r(2), String)

                    End If
                End If
            Catch ex As Exception
                System.Diagnostics.Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load Failed to get database version")
            End Try
            Dim strExpire As String = Nothing
            Dim strCreate As String = Nothing

            Dim decoder As Licence.Decode
            decoder = New Licence.Decode()
            Dim errString As String
            ' An empty return string means the licence decoded; any other text is an error message
            ' and leaves all licence labels blank.
            errString = decoder.DecodeLicence(UserSettings.Licence)
            If (errString.Length > 0) Then
                ' License error
                System.Diagnostics.Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load Decode error '" & errString & "'")
            Else
                lblLicensedUser.Text = decoder.LicenceDetail.Licensor
                lblPostCode.Text = decoder.LicenceDetail.Postcode
                lblMaxRecords.Text = decoder.LicenceDetail.LicenceCount
                ' The meaning of ExpiryDate depends on the licence type. For a demo licence it is
                ' a day count added to the start date. Otherwise it is a six-character date in the
                ' same two-digit year, month, day layout parsed below.
                strExpire = decoder.LicenceDetail.ExpiryDate
                strCreate = decoder.LicenceDetail.CreationDate
                If lblPostCode.Text.Trim() = "DEMO" Then
                    Dim strStart As String = Nothing
                    ' When this returns True, strStart is read as six digits holding year, month
                    ' and day. The CInt calls sit outside the inner Try, so non-numeric text there
                    ' goes to the outer Catch.
                    If GetDemoExpiryDate(strStart) Then
                        Dim nDay, nMonth, nYear As Integer
                        nYear = CInt(strStart.Substring(0, 2))
                        nMonth = CInt(strStart.Substring(2, 2))
                        nDay = CInt(strStart.Substring(4, 2))
                        Try
                            Dim expDate As DateTime
                            Dim diff As Double
                            ' The two-digit year is an offset from 2000. An impossible month or
                            ' day makes the DateTime constructor throw, which is caught below and
                            ' traced with the parsed parts.
                            expDate = New DateTime(2000 + nYear, nMonth, nDay)
                            Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load Demo start date " + expDate.ToLongDateString())
                            lblLicenseIssued.Text = expDate.ToLongDateString()
                            ' The demo length in days turns the start date into the end date. For
                            ' example, a start date plus "30" gives a date thirty days later.
                            expDate = expDate.AddDays(Integer.Parse(strExpire))
                            Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load Demo end date " + expDate.ToLongDateString())
                            lblSupportExpires.Text = expDate.ToLongDateString()
                            ' TotalDays is fractional and goes negative once the end date has
                            ' passed.
                            diff = expDate.Subtract(DateTime.Now).TotalDays
                            Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load days left " + CStr(diff))
                            ' The warning shows whenever fewer days remain than the full demo
                            ' length.
                            If diff < Integer.Parse(strExpire) Then
                                lblExpiresMessage.Visible = True
                                If diff < 0 Then
                                    lblExpiresMessage.Text = "License has expired"
                                Else
                                    ' Rounds the remaining days up, so 12.4 days left is shown as
                                    ' 13.
                                    lblExpiresMessage.Text = "DAYS UNTIL PRODUCT REVERTS TO LIMITED-FUNCTION: " + CStr(System.Math.Ceiling(diff))
                                End If
                            End If
                        Catch ex As Exception
                            System.Diagnostics.Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load Bad expire date " + CStr(nYear) + " " + CStr(nMonth) + " " + CStr(nDay))
                        End Try
                    Else
                        System.Diagnostics.Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load Bad Demo Key !!")
                    End If
                Else
                    ' Not demo licence
                    If (strExpire.Trim().Length = 6) Then
                        Dim nDay, nMonth, nYear As Integer
                        nYear = CInt(strExpire.Substring(0, 2))
                        nMonth = CInt(strExpire.Substring(2, 2))
                        nDay = CInt(strExpire.Substring(4, 2))
                        Try
                            Dim expDate As DateTime
                            Dim diff As Double
                            expDate = New DateTime(2000 + nYear, nMonth, nDay)
                            lblSupportExpires.Text = expDate.ToLongDateString()
                            diff = expDate.Subtract(DateTime.Now).TotalDays
                            Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load days left " + CStr(diff))
                            ' Full licences warn only inside the final 30 days, for example 29.2
                            ' days left shows 30. A negative value switches the text to the
                            ' expired message.
                            If diff < 30 Then
                                lblExpiresMessage.Visible = True
                                If diff < 0 Then
                                    lblExpiresMessage.Text = "License has expired"
                                Else
                                    lblExpiresMessage.Text = "DAYS UNTIL PRODUCT REVERTS TO LIMITED-FUNCTION: " + CStr(System.Math.Ceiling(diff))
                                End If
                            End If
                        Catch ex As Exception
                            System.Diagnostics.Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load Bad expire date " + CStr(nYear) + " " + CStr(nMonth) + " " + CStr(nDay))
                        End Try
                    End If
                    ' The issue date uses the same six-character layout as the expiry date. If it
                    ' cannot be parsed, the issued label stays empty and only a trace line is
                    ' written.
                    If (strCreate.Trim().Length = 6) Then
                        Dim nDay, nMonth, nYear As Integer
                        nYear = CInt(strCreate.Substring(0, 2))
                        nMonth = CInt(strCreate.Substring(2, 2))
                        nDay = CInt(strCreate.Substring(4, 2))
                        Try
                            lblLicenseIssued.Text = (New DateTime(2000 + nYear, nMonth, nDay)).ToLongDateString()
                        Catch ex As Exception
                            System.Diagnostics.Trace.WriteLine("frmSplashScreen.frmSplashScreen_Load Bad create date " + CStr(nYear) + " " + CStr(nMonth) + " " + CStr(nDay))
                        End Try
                    End If
                End If

            End If
        Catch ex As Exception
            ' The Boolean passed here is False. What it controls is defined inside LogError.
            LogError("frmSplashScreen.frmSplashScreen_Load", ex, False)
        End Try
    End Sub

End Class
