Imports Microsoft.Win32
Imports System.Data.SqlClient

''' <summary>
''' Modal dialog that collects one computer record. The caller sets db, and optionally dtMap, before
''' showing it; OK passes the trimmed field values to ManualAddAsset.
''' </summary>
Public Class frmAddComputer
    Inherits System.Windows.Forms.Form

    Private Const cMyClass As String = "frmAddComputer."

    ''' <summary>
    ''' Used only on first load to relabel the fields; when it is Nothing, the designer label texts
    ''' stay.
    ''' </summary>
    Public dtMap As DataTable
    ''' <summary>
    ''' Handed unchanged to ManualAddAsset on OK, so it must be set before the user can press OK.
    ''' </summary>
    Public db As DBAccess

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Windows Form Designer generated code "
    Public Property AssetID() As String
        Get
            ' Trims the text and strips single quotes, so "  PC'01 " is read back as "PC01". The
            ' setter writes its value raw.
            Return Me.txtAssetID.Text.Trim().Replace("'", "")
        End Get
        Set(ByVal Value As String)
            Me.txtAssetID.Text = Value
        End Set
    End Property
    Public ReadOnly Property AssetType() As String
        Get
            ' Linux is tested before Mac. When neither is checked, "Win32" is returned, which also
            ' covers the state before Load checks Windows.
            If Me.chLinux.Checked = True Then
                Return "Linux"
            ElseIf Me.chkMac.Checked = True Then
                Return "Mac"
            Else
                Return "Win32"
            End If
        End Get
    End Property
    Public ReadOnly Property PrimaryLogin() As String
        Get
            Return Me.txtPrimaryLogin.Text.Trim()
        End Get
    End Property
    Public ReadOnly Property PrimaryFullName() As String
        Get
            Return Me.txtPrimaryFullName.Text.Trim()
        End Get
    End Property
    Public ReadOnly Property SecondaryLogin() As String
        Get
            Return Me.txtSecondaryLogin.Text.Trim()
        End Get
    End Property
    Public ReadOnly Property SecondaryFullName() As String
        Get
            Return Me.txtSecondaryFullName.Text.Trim()
        End Get
    End Property
    Public ReadOnly Property DeptID() As String
        Get
            Return Me.txtDepartment.Text.Trim()
        End Get
    End Property
    Public ReadOnly Property ProjectID() As String
        Get
            Return Me.txtProject.Text.Trim()
        End Get
    End Property
    Public ReadOnly Property BuildingNo() As String
        Get
            Return Me.txtBuilding.Text.Trim()
        End Get
    End Property
    Public ReadOnly Property RoomNo() As String
        Get
            Return Me.txtRoom.Text.Trim()
        End Get
    End Property

#End Region

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try

            ' Any failure to open the help file is logged and swallowed, so the dialog stays open.
            Help.ShowHelp(Me, UserSettings.HelpFileName)

        Catch ex As Exception
            LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Trace.WriteLine(cMyClass & "btnClose_Click")
        ' Hiding instead of closing keeps this instance and its field values, so the caller can
        ' read the properties after ShowDialog returns and show the form again.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine(cMyClass & "btnClose_Click")

        Try
            ' ManualAddAsset returns an error text, and an empty string means the record was
            ' added.
            Dim sErr As String = ManualAddAsset(db, Me.AssetID, AssetType, PrimaryLogin, PrimaryFullName, SecondaryLogin, SecondaryFullName, DeptID, ProjectID, BuildingNo, RoomNo)

            Dim f As New frmShowMessage
            If sErr.Length > 0 Then
                f.Text = "Failed to add asset"
                f.Message = sErr
            Else
                f.Text = "Add computer"
                f.Message = "New record added successfully"
                ' Only the asset ID is cleared, so the user details remain for the next computer.
                ' The emptied ID also turns OK off again through txtAssetID_ValueChanged.
                Me.AssetID = ""
            End If
            ' Both outcomes are reported modally over this dialog, which stays open for further
            ' entries.
            f.ShowDialog(Me)
            f.Dispose()

        Catch ex As Exception
            LogError(cMyClass & "btnClose_Click", ex, False)
        End Try
    End Sub

    Private Sub frmAddComputer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The static flag applies per form instance, so relabelling and the Windows default
            ' happen only on the first Load.
            Static bFirstTime As Boolean = True
            If Not bFirstTime Then Exit Sub
            bFirstTime = False

            If Not dtMap Is Nothing Then
                lblAssetID.Text = GetRedefinedColumnName(dtMap, "Admin", "AssetID")
                lblPrimaryLogin.Text = GetRedefinedColumnName(dtMap, "Admin", "PrimaryLogin")
                lblPrimaryFullName.Text = GetRedefinedColumnName(dtMap, "Admin", "PrimaryFullName")
                lblSecondaryLogin.Text = GetRedefinedColumnName(dtMap, "Admin", "SecondaryLogin")
                lblSecondaryFullName.Text = GetRedefinedColumnName(dtMap, "Admin", "SecondaryFullName")
                lblDepartment.Text = GetRedefinedColumnName(dtMap, "Admin", "DeptID")
                lblProject.Text = GetRedefinedColumnName(dtMap, "Admin", "ProjectID")
                lblBuilding.Text = GetRedefinedColumnName(dtMap, "Admin", "BuildingNo")
                lblRoom.Text = GetRedefinedColumnName(dtMap, "Admin", "RoomNo")
            End If
            ' Windows is the default choice, which matches the Win32 fallback in AssetType.
            chkWindows.Checked = True

        Catch ex As Exception
            LogError(cMyClass & "frmAddComputer_Load", ex, False)
        End Try

    End Sub

    Private Sub txtAssetID_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAssetID.ValueChanged
        ' The trimmed text is tested, so an ID of "   " leaves OK disabled.
        Me.btnOK.Enabled = Me.txtAssetID.Text.Trim().Length > 0
    End Sub
End Class
