''' <summary>
''' First-run registration form. Load shows the details already held in UserSettings; OK copies
''' every field back into the UserSettings.Reg_* values, which Utils.SendRegistrationDetails sends
''' and SaveUserSettings stores with the other settings. OK stays disabled until a name and an
''' e-mail address are given; Cancel changes nothing.
''' </summary>
Public Class frmRegistration

    Private Const cMyClass As String = "frmRegistration."

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmRegistration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine(cMyClass & "frmRegistration_Load")
        Try
            txtName.Text = UserSettings.Reg_Name
            txtEmail.Text = UserSettings.Reg_Email
            txtTelephone.Text = UserSettings.Reg_Telephone
            txtCountry.Text = UserSettings.Reg_Country
            txtNumberOfComputers.Value = UserSettings.Reg_NumberOfComputersToAudit
            txtWhereDidYouHear.Text = UserSettings.Reg_WhereDidYouHearAboutUs
            txtOrganization.Text = UserSettings.Reg_Organization
            txtAddress.Text = UserSettings.Reg_Address
            txtCityState.Text = UserSettings.Reg_CityState
            txtZipPostcode.Text = UserSettings.Reg_ZipPostcode
            chkJoinNewsletter.Checked = UserSettings.Reg_JoinNewsletterList
        Catch ex As Exception
            LogError(cMyClass & "frmRegistration_Load", ex, False)
        End Try
        EnableOK()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine(cMyClass & "btnOK_Click")
        Try
            UserSettings.Reg_Name = txtName.Text.Trim
            UserSettings.Reg_Email = txtEmail.Text.Trim
            UserSettings.Reg_Telephone = txtTelephone.Text.Trim
            UserSettings.Reg_Country = txtCountry.Text.Trim
            ' An empty or non-numeric entry counts as 0, the setting's default.
            If IsNumeric(txtNumberOfComputers.Value) Then
                UserSettings.Reg_NumberOfComputersToAudit = CInt(txtNumberOfComputers.Value)
            Else
                UserSettings.Reg_NumberOfComputersToAudit = 0
            End If
            UserSettings.Reg_WhereDidYouHearAboutUs = txtWhereDidYouHear.Text.Trim
            UserSettings.Reg_Organization = txtOrganization.Text.Trim
            UserSettings.Reg_Address = txtAddress.Text.Trim
            UserSettings.Reg_CityState = txtCityState.Text.Trim
            UserSettings.Reg_ZipPostcode = txtZipPostcode.Text.Trim
            UserSettings.Reg_JoinNewsletterList = chkJoinNewsletter.Checked
        Catch ex As Exception
            LogError(cMyClass & "btnOK_Click", ex, False)
        End Try
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub txtNameOrEmail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtEmail.TextChanged
        EnableOK()
    End Sub

    ''' <summary>
    ''' A registration needs at least a name and an e-mail address that contains "@".
    ''' </summary>
    Private Sub EnableOK()
        btnOK.Enabled = txtName.Text.Trim.Length > 0 AndAlso txtEmail.Text.IndexOf("@"c) > 0
    End Sub

End Class
