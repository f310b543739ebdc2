Imports CommonRoutines
Imports LicDecode
Imports WNet

''' <summary>
''' An About dialog that fills its labels in Load from three sources: the application version, the
''' ctlDBVersion table read through db, and the licence string decoded from UserSettings.Licence.
''' Each failure is traced or logged, and whatever was already filled stays on screen.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Prefix for every Trace and LogError message, so the output shows which form and handler
    ''' wrote each line.
    ''' </summary>
    Private Const cMyClass As String = "frmAbout."

    ''' <summary>
    ''' Must be set by the caller before the form loads. If it is unset or closed, the database
    ''' label keeps its "?.?.?" placeholder.
    ''' </summary>
    Public db As DBAccess

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the form in a fixed order: links, versions, then the licence. A decode error exits
    ''' early, after the links and versions are already shown. Any exception not caught inside is
    ''' logged by the outer Catch without stopping the dialog.
    ''' </summary>
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lnkBuy.Text = "Buy or upgrade or email sales@vendor.example"
            ' Offsets are traced over the text above: (0,3) is "Buy", (7,7) is "upgrade" and
            ' (24,20) is the 20-character email address. Links(0) to Links(2) are meant to match
            ' these three Add calls in order.
            lnkBuy.Links.Clear()
            lnkBuy.Links.Add(0, 3)
            lnkBuy.Links.Add(7, 7)
            lnkBuy.Links.Add(24, 20)
            lnkBuy.Links(0).LinkData = "http://shop.vendor.example/shops/index.asp"
            lnkBuy.Links(1).LinkData = "http://support.vendor.example/ics/support/default.asp?deptID=1808&task=knowledge&questionID=155"
            lnkBuy.Links(2).LinkData = "mailto:sales@vendor.example?subject=Sales"

            lnkSupport.Text = "Support or email support@vendor.example"
            ' (0,7) covers "Support" and (17,22) covers the 22-character address. The two LinkData
            ' values below follow the same order.
            lnkSupport.Links.Clear()
            lnkSupport.Links.Add(0, 7)
            lnkSupport.Links.Add(17, 22)
            lnkSupport.Links(0).LinkData = "http://support.vendor.example/ics/support/default.asp?deptID=1808"
            lnkSupport.Links(1).LinkData = "mailto:support@vendor.example?subject=Support"

            lblConsoleVersion.Text = "Console " & Application.ProductVersion
            ' This placeholder stays unless the query below returns exactly one row.
            lblDatabaseVersion.Text = "Database ?.?.? "

            ' This inner Try keeps a database failure from skipping the licence section. A null db
            ' ends up here as well.
            Try
                If db.IsDBOpen Then
                    Dim dt As New DataTable
                    db.FillDataTable("SELECT Major, Minor, Revision FROM ctlDBVersion", dt)
                    ' Zero rows or several rows both leave the placeholder in place.
                    If dt.Rows.Count = 1 Then
                        Dim dr As DataRow = dt.Rows(0)
                        lblDatabaseVersion.Text = "Database " & CStr(dr(0)) & "." & CStr(dr(1)) & "." & CStr(dr(2))
                    End If
                End If
            Catch ex As Exception
                Trace.WriteLine(cMyClass & "frmAbout_Load Failed to get database version")
            End Try

            Dim sLicenceExpire As String
            Dim sLicenceCreate As String
            sLicenceExpire = Nothing
            sLicenceCreate = Nothing

            Dim oDecode As New Licence.Decode()

            ' A non-empty return means the decode failed. The licence labels then stay blank.
            Dim sError As String = oDecode.DecodeLicence(UserSettings.Licence)
            If sError.Length > 0 Then
                Trace.WriteLine(cMyClass & "frmAbout_Load Decode error '" & sError & "'")
                Exit Sub
            End If
            lblLicensedUser.Text = oDecode.LicenceDetail.Licensor
            lblPostCode.Text = oDecode.LicenceDetail.Postcode
            lblMaxRecords.Text = oDecode.LicenceDetail.LicenceCount
            sLicenceExpire = oDecode.LicenceDetail.ExpiryDate
            sLicenceCreate = oDecode.LicenceDetail.CreationDate

            ' A postcode of "DEMO" marks a trial licence. In this case ExpiryDate holds a number
            ' of days, not a yymmdd date.
            If lblPostCode.Text.Trim = "DEMO" Then
                Dim sExpiryDate As String
                Dim Year As Integer
                Dim Month As Integer
                Dim Day As Integer
                Dim Milestone As Date
                Dim ExpiryDate As Date
                Dim DaysLeft As Double


                sExpiryDate = Nothing
                ' Returns the demo start as a yymmdd string. The CInt calls below sit outside the
                ' inner Try, so bad digits reach the outer Catch.
                If Utils.GetDemoExpiryDate(sExpiryDate) Then

                    Year = CInt(sExpiryDate.Substring(0, 2))
                    Month = CInt(sExpiryDate.Substring(2, 2))
                    Day = CInt(sExpiryDate.Substring(4, 2))
                    Try
                        ' Two-digit years map to 2000 to 2099.
                        Milestone = New Date(2000 + Year, Month, Day)
                        Trace.WriteLine(cMyClass & "frmAbout_Load Demo start date " & Milestone.ToLongDateString)            'day 1 of demo
                        lblLicenseIssued.Text = Milestone.ToLongDateString

                        ' Expiry is the start date plus the licence day count. For a 30-day demo,
                        ' the expiry is 30 days after day 1.
                        ExpiryDate = Milestone.AddDays(Int32.Parse(sLicenceExpire))
                        Trace.WriteLine(cMyClass & "frmAbout_Load Demo end date " & ExpiryDate.ToLongDateString)              'end of demo
                        lblSupportExpires.Text = ExpiryDate.ToLongDateString
                        DaysLeft = ExpiryDate.Subtract(DateTime.Now).TotalDays
                        Trace.WriteLine(cMyClass & "frmAbout_Load days left " & CStr(DaysLeft))
                        ' The test is against the full trial length, so the banner appears as soon
                        ' as any part of the trial has passed. With 29.2 days left of 30, it shows
                        ' "30" because Ceiling rounds up.
                        If DaysLeft < Int32.Parse(sLicenceExpire) Then
                            lblExpiresMessage.Visible = True
                            ' A negative count means the expiry date is already past.
                            If DaysLeft < 0 Then
                                lblExpiresMessage.Text = "License has expired"
                            Else
                                lblExpiresMessage.Text = "DAYS UNTIL PRODUCT REVERTS TO LIMITED-FUNCTION: " & CStr(Math.Ceiling(DaysLeft))
                            End If
                        End If
                    Catch ex As Exception
                        ' This catches invalid date parts and a day count that is not numeric.
                        Trace.WriteLine(cMyClass & "frmAbout_Load Bad expire date " & CStr(Year) & " " & CStr(Month) & " " & CStr(Day))
                    End Try
                Else
                    Trace.WriteLine(cMyClass & "frmAbout_Load Bad Demo Key !!")
                End If
            Else
                ' A full licence stores its expiry as yymmdd. Only a value that is six characters
                ' once trimmed is parsed. Otherwise the label stays blank and no warning is shown.
                If sLicenceExpire.Trim.Length = 6 Then

                    Dim Year As Integer = CInt(sLicenceExpire.Substring(0, 2))
                    Dim Month As Integer = CInt(sLicenceExpire.Substring(2, 2))
                    Dim Day As Integer = CInt(sLicenceExpire.Substring(4, 2))
                    Dim Part_off_date As Date
                    Try
                        Part_off_date = New Date(2000 + Year, Month, Day)
                        lblSupportExpires.Text = Part_off_date.ToLongDateString
                        Dim DaysLeft As Double = Part_off_date.Subtract(DateTime.Now).TotalDays
                        Trace.WriteLine(cMyClass & "frmAbout_Load days left " & CStr(DaysLeft))
                        ' The banner appears in the last 30 days. At 12.3 days left it reads 13.
                        ' Past the date it reads "License has expired".
                        If DaysLeft < 30 Then
                            'NB: this date is not really the support date, just the end of a module
                            'the consol will continue to run so warn the user of the limit not stop it
                            lblExpiresMessage.Visible = True
                            If DaysLeft < 0 Then
                                lblExpiresMessage.Text = "License has expired"
                            Else
                                lblExpiresMessage.Text = "DAYS UNTIL PRODUCT REVERTS TO LIMITED-FUNCTION: " & CStr(Math.Ceiling(DaysLeft))
                            End If
                        End If

                    Catch ex As Exception
                        Trace.WriteLine(cMyClass & "frmAbout_Load Bad expire date " & CStr(Year) & " " & CStr(Month) & " " & CStr(Day))
                    End Try
                End If
                ' Uses the same yymmdd rule as the expiry date. A creation date that fails to
                ' parse is traced and leaves the issued label blank.
                If sLicenceCreate.Trim.Length = 6 Then

                    Dim Year As Integer = CInt(sLicenceCreate.Substring(0, 2))
                    Dim Month As Integer = CInt(sLicenceCreate.Substring(2, 2))
                    Dim Day As Integer = CInt(sLicenceCreate.Substring(4, 2))
                    Dim Part_off_date As Date
                    Try
                        Part_off_date = New Date(2000 + Year, Month, Day)
                        lblLicenseIssued.Text = Part_off_date.ToLongDateString
                    Catch ex As Exception
                        Trace.WriteLine(cMyClass & "frmAbout_Load Bad create date " & CStr(Year) & " " & CStr(Month) & " " & CStr(Day))
                    End Try
                End If
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "frmAbout_Load", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' The button's Cancel result is applied before this Click handler runs, so both a click and
    ''' Esc (through CancelButton) end with OK. Hide leaves the instance for the caller to dispose.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCopyLicenseInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyLicenseInfo.Click
        Try
            ' Passing True keeps the licence text on the clipboard after the application exits.
            Clipboard.SetDataObject(UserSettings.Licence, True)
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnCopyLicenseInfo_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the clicked link's LinkData in a modal browser form. The browser is disposed after it
    ''' closes, because ShowDialog does not dispose it.
    ''' </summary>
    Private Sub lnkBuy_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkBuy.LinkClicked
        Try
            Dim sLink As String = CStr(e.Link.LinkData)
            Trace.WriteLine(cMyClass & "lnkBuy_LinkClicked Link '" & sLink & "'")
            e.Link.Visited = True
            Dim Browser As New frmWebBrowser
            Browser.AxWebBrowser1.Navigate(sLink)
            Browser.WinSize = New Size(800, 700)
            ' Mailto links are flagged so the browser form treats them as an email request rather
            ' than a page.
            If sLink.StartsWith("mailto:") Then
                Browser.EmailRequest = True
            End If
            Browser.ShowDialog()
            Browser.Dispose()
        Catch ex As Exception
            Utils.LogError(cMyClass & "lnkBuy_LinkClicked", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as lnkBuy_LinkClicked, for the two support links.
    ''' </summary>
    Private Sub lnkSupport_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSupport.LinkClicked
        Try
            Dim sLink As String = CStr(e.Link.LinkData)
            Trace.WriteLine(cMyClass & "lnkSupport_LinkClicked Link '" & sLink & "'")
            e.Link.Visited = True
            Dim Browser As New frmWebBrowser
            Browser.AxWebBrowser1.Navigate(sLink)
            Browser.WinSize = New Size(800, 700)
            If sLink.StartsWith("mailto:") Then
                Browser.EmailRequest = True
            End If
            Browser.ShowDialog()
            Browser.Dispose()
        Catch ex As Exception
            Utils.LogError(cMyClass & "lnkSupport_LinkClicked", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help file named in UserSettings. A missing or bad file is logged rather than shown
    ''' to the user.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so F1 reaches the form even when a child control has focus.
    ''' </summary>
    Private Sub frmAbout_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Utils.LogError(cMyClass & "frmAbout_KeyDown", ex, False)
            End Try
        End If
    End Sub
End Class
