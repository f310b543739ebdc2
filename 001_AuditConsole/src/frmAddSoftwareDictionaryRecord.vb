Partial Public Class frmAddSoftwareDictionaryRecord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix that every LogError call joins with the handler name, giving a location such as
    ''' "frmAddSoftwareDictionaryRecord.btnOK_Click".
    ''' </summary>
    Private Const cMyClass As String = "frmAddSoftwareDictionaryRecord."
    ''' <summary>
    ''' Must be set by the caller before the form loads, because Load and both SelectionChanged
    ''' handlers query through it; if it is Nothing, the exception is caught and logged and the
    ''' lists stay empty.
    ''' </summary>
    Public db As DBAccess

    Public ReadOnly Property Manufacture() As String
        Get
            Return m_Manufacture
        End Get
    End Property

    Public ReadOnly Property PackageName() As String
        Get
            Return m_PackageName
        End Get
    End Property

    Public ReadOnly Property MajorVersion() As String
        Get
            Return m_MajorVersion
        End Get
    End Property

    Public ReadOnly Property MinorVersion() As String
        Get
            Return m_MinorVersion
        End Get
    End Property

    ''' <summary>
    ''' Set to 1 when the box was checked and 0 when it was not, but only by btnOK_Click, so it
    ''' stays -1 unless OK was clicked.
    ''' </summary>
    Public ReadOnly Property ProtectedPackage() As Integer
        Get
            Return m_ProtectedPackage
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_Manufacture As String = ""
    Private m_PackageName As String = ""
    Private m_MajorVersion As String = ""
    Private m_MinorVersion As String = ""
    ''' <summary>
    ''' -1 marks that OK was never pressed; 0 and 1 are written only in btnOK_Click.
    ''' </summary>
    Private m_ProtectedPackage As Integer = -1

    ''' <summary>
    ''' Fills only the vendor list; the package and version lists are filled later by the
    ''' SelectionChanged handlers as the user narrows the choice.
    ''' </summary>
    Private Sub frmAddSoftwareDictionaryRecord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.frmAddSoftwareDictionaryRecord_Load")


        Try

            Dim oData As DataRow
            Dim oTable As New DataTable

            ' Company is aliased as Manufacture, and DISTINCT makes each vendor appear once
            ' however many packages it has.
            db.FillDataTable("SELECT DISTINCT Company as Manufacture FROM SWPackage ORDER BY Company", oTable)
            For Each oData In oTable.Rows
                cmbManufacture.Items.Add(CType(oData(0), String))
            Next
        Catch ex As Exception
            LogError(cMyClass & "frmAddSoftwareDictionaryRecord_Load", ex, False)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.btnCancel_Click")

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' Hides rather than closes, so the caller can still read the result properties after the
        ' modal call returns.
        Me.Hide()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.btnOK_Click")


        Try

            ' Values are copied into fields only here, so the public properties keep their empty
            ' defaults if the dialog is cancelled.
            m_Manufacture = cmbManufacture.Text.Trim()
            m_PackageName = cmbPackageName.Text.Trim()
            m_MajorVersion = cmbMajorVersion.Text.Trim()
            m_MinorVersion = cmbMinorVersion.Text.Trim()

            If (chkProtectPackage.Checked) Then
                m_ProtectedPackage = 1
            Else
                m_ProtectedPackage = 0
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Catch ex As Exception
            LogError(cMyClass & "btnOK_Click", ex, False)
        End Try

    End Sub

    Private Sub cmbManufacture_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbManufacture.ValueChanged

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbManufacture_ValueChanged")
        Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbManufacture_ValueChanged ->" & cmbManufacture.Text & "<-")

        ' Any change of the vendor text wipes the dependent package and version choices and
        ' disables OK, so a version cannot stay paired with a different vendor.
        cmbPackageName.Items.Clear()
        cmbPackageName.Text = ""
        cmbMajorVersion.Items.Clear()
        cmbMajorVersion.Text = ""
        cmbMinorVersion.Items.Clear()
        cmbMinorVersion.Text = ""
        btnOK.Enabled = False

    End Sub

    Private Sub cmbManufacture_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbManufacture.SelectionChanged

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbManufacture_SelectionChanged")


        Try
            Dim sManufacture As String
            Dim oData As DataRow
            Dim oTable As DataTable

            sManufacture = cmbManufacture.Text

            Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbManufacture_SelectionChanged ->" & sManufacture & "<-")

            oTable = New DataTable

            ' Single quotes are doubled to keep the vendor inside the SQL literal, so O'Brien is
            ' sent as 'O''Brien'.
            db.FillDataTable("SELECT DISTINCT CryPackage FROM SWPackage WHERE Company = '" & sManufacture.Replace("'", "''") & "' ", oTable)
            For Each oData In oTable.Rows
                ' Null package names are added as they are; only non-null values are run through
                ' EnDeCrypt and trimmed before being shown.
                If Not (oData.IsNull(0)) Then
                    oData(0) = EnDeCrypt(CType(oData(0), String)).Trim()
                End If
                cmbPackageName.Items.Add(CType(oData(0), String))
            Next

            If (cmbPackageName.Items.Count > 0) Then
                cmbPackageName.SelectedIndex = 0
            End If
            ' Called after the refill so OK reflects the new selection rather than the cleared
            ' state left by ValueChanged.
            EnableOK()
        Catch ex As Exception
            LogError(cMyClass & "cmbManufacture_SelectionChanged", ex, False)
        End Try

    End Sub

    Private Sub cmbPackageName_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPackageName.ValueChanged

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbPackageName_ValueChanged")
        Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbPackageName_ValueChanged ->" & cmbPackageName.Text & "<-")

        ' Mirrors the vendor reset one level down: the vendor stays, but the versions and OK state
        ' are cleared.
        cmbMajorVersion.Items.Clear()
        cmbMajorVersion.Text = ""
        cmbMinorVersion.Items.Clear()
        cmbMinorVersion.Text = ""
        btnOK.Enabled = False

    End Sub


    Private Sub cmbPackageName_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPackageName.SelectionChanged

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbPackageName_SelectionChanged")

        Try
            Dim sPackage As String
            Dim oData As DataRow
            Dim oTable As DataTable

            sPackage = cmbPackageName.Text

            Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbPackageName_SelectionChanged ->" & sPackage & "<-")

            oTable = New DataTable

            ' The displayed name is passed through EnDeCrypt again to form the CryPackage value
            ' matched in the query.
            db.FillDataTable("SELECT DISTINCT MajorVersion, MinorVersion FROM SWPackage WHERE CryPackage = '" & EnDeCrypt(sPackage).Replace("'", "''") & "' ", oTable)
            For Each oData In oTable.Rows
                ' Major and minor values are added in the same row order, so item i of each list
                ' comes from one row; DISTINCT applies to the pair, so one major version can
                ' appear several times.
                cmbMajorVersion.Items.Add(CType(oData(0), String))
                cmbMinorVersion.Items.Add(CType(oData(1), String))
            Next

            If (cmbMajorVersion.Items.Count > 0) Then
                cmbMajorVersion.SelectedIndex = 0
            End If

            If (cmbMinorVersion.Items.Count > 0) Then
                cmbMinorVersion.SelectedIndex = 0
            End If

            EnableOK()

        Catch ex As Exception
            LogError(cMyClass & "cmbPackageName_SelectionChanged", ex, False)
        End Try

    End Sub


    ''' <summary>
    ''' Disables OK first, so any early exit or exception leaves it disabled; a vendor of "  " trims
    ''' to length 0 and exits at the first check.
    ''' </summary>
    Private Sub EnableOK()

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.EnableOK")

        Me.btnOK.Enabled = False

        Try
            If Not (cmbManufacture.Text.Trim().Length > 0) Then Exit Sub
            If Not (cmbPackageName.Text.Trim().Length > 0) Then Exit Sub
            ' The minor version is not checked, so OK can be enabled while the minor version is
            ' blank.
            If Not (cmbMajorVersion.Text.Trim().Length > 0) Then Exit Sub

            Me.btnOK.Enabled = True

        Catch ex As Exception
            LogError(cMyClass & "EnableOK", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Major version edits and selections re-check OK without clearing anything, because no other
    ''' list depends on the major version.
    ''' </summary>
    Private Sub cmbMajorVersion_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMajorVersion.ValueChanged

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbMajorVersion_ValueChanged")

        EnableOK()

    End Sub


    Private Sub cmbMajorVersion_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMajorVersion.SelectionChanged

        Trace.WriteLine("frmAddSoftwareDictionaryRecord.cmbMajorVersion_SelectionChanged")

        EnableOK()

    End Sub


    Private Sub frmAddSoftwareDictionaryRecord_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' The designer sets KeyPreview to True, so the form receives F1 even while a combo box has
        ' focus.
        If e.KeyCode = Windows.Forms.Keys.F1 Then
            Try
                Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmAddSoftwareDictionaryRecord_KeyDown", ex, False)
            End Try
        End If

    End Sub

End Class
