<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegistration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtTelephone As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtOrganization As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAddress As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtCityState As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtZipPostcode As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCountry As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtNumberOfComputers As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtWhereDidYouHear As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents chkJoinNewsletter As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblTop = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtEmail = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtTelephone = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtOrganization = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtAddress = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtCityState = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtZipPostcode = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtCountry = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtNumberOfComputers = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtWhereDidYouHear = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.chkJoinNewsletter = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.btnOK = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTelephone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOrganization, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCityState, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtZipPostcode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNumberOfComputers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWhereDidYouHear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTop
        '
        Me.lblTop.Location = New System.Drawing.Point(8, 8)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(408, 24)
        Me.lblTop.TabIndex = 19
        Me.lblTop.Text = "Please register your copy of galnoFen. Name and e-mail address are required."
        Me.lblTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 21)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(184, 40)
        Me.txtName.MaxLength = 255
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(232, 21)
        Me.txtName.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 21)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "E-mail address"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(184, 68)
        Me.txtEmail.MaxLength = 255
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(232, 21)
        Me.txtEmail.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 21)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Telephone"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTelephone
        '
        Me.txtTelephone.Location = New System.Drawing.Point(184, 96)
        Me.txtTelephone.MaxLength = 255
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.Size = New System.Drawing.Size(232, 21)
        Me.txtTelephone.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 124)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(168, 21)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Organization"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtOrganization
        '
        Me.txtOrganization.Location = New System.Drawing.Point(184, 124)
        Me.txtOrganization.MaxLength = 255
        Me.txtOrganization.Name = "txtOrganization"
        Me.txtOrganization.Size = New System.Drawing.Size(232, 21)
        Me.txtOrganization.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 21)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Address"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(184, 152)
        Me.txtAddress.MaxLength = 255
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(232, 21)
        Me.txtAddress.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 180)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(168, 21)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "City / State"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCityState
        '
        Me.txtCityState.Location = New System.Drawing.Point(184, 180)
        Me.txtCityState.MaxLength = 255
        Me.txtCityState.Name = "txtCityState"
        Me.txtCityState.Size = New System.Drawing.Size(232, 21)
        Me.txtCityState.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 208)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(168, 21)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Zip / Postcode"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtZipPostcode
        '
        Me.txtZipPostcode.Location = New System.Drawing.Point(184, 208)
        Me.txtZipPostcode.MaxLength = 255
        Me.txtZipPostcode.Name = "txtZipPostcode"
        Me.txtZipPostcode.Size = New System.Drawing.Size(232, 21)
        Me.txtZipPostcode.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 236)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(168, 21)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Country"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCountry
        '
        Me.txtCountry.Location = New System.Drawing.Point(184, 236)
        Me.txtCountry.MaxLength = 255
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.Size = New System.Drawing.Size(232, 21)
        Me.txtCountry.TabIndex = 7
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 264)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(168, 21)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "Number of computers to audit"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNumberOfComputers
        '
        Me.txtNumberOfComputers.Location = New System.Drawing.Point(184, 264)
        Me.txtNumberOfComputers.MaskInput = "nnnnnn"
        Me.txtNumberOfComputers.MaxValue = 999999
        Me.txtNumberOfComputers.MinValue = 0
        Me.txtNumberOfComputers.Name = "txtNumberOfComputers"
        Me.txtNumberOfComputers.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtNumberOfComputers.Size = New System.Drawing.Size(80, 21)
        Me.txtNumberOfComputers.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 292)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(168, 21)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "Where did you hear about us?"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWhereDidYouHear
        '
        Me.txtWhereDidYouHear.Location = New System.Drawing.Point(184, 292)
        Me.txtWhereDidYouHear.MaxLength = 255
        Me.txtWhereDidYouHear.Name = "txtWhereDidYouHear"
        Me.txtWhereDidYouHear.Size = New System.Drawing.Size(232, 21)
        Me.txtWhereDidYouHear.TabIndex = 9
        '
        'chkJoinNewsletter
        '
        Me.chkJoinNewsletter.Location = New System.Drawing.Point(184, 320)
        Me.chkJoinNewsletter.Name = "chkJoinNewsletter"
        Me.chkJoinNewsletter.Size = New System.Drawing.Size(232, 21)
        Me.chkJoinNewsletter.TabIndex = 10
        Me.chkJoinNewsletter.Text = "Join the newsletter list"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(248, 356)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(336, 356)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        '
        'frmRegistration
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 392)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkJoinNewsletter)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTelephone)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtOrganization)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtCityState)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtZipPostcode)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtCountry)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtNumberOfComputers)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtWhereDidYouHear)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.lblTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegistration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registration"
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTelephone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOrganization, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCityState, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtZipPostcode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNumberOfComputers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWhereDidYouHear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
