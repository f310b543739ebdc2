''' <summary>
''' After the dialog closes with OK, SourceConnectionString holds the OLE DB connection string built
''' from the last successful database selection. It is Nothing until the picker returns OK.
''' </summary>
Public Class frmImportgalnoFenData
    ''' <summary>
    ''' This prefix is joined with the handler name for trace and error-log entries, e.g.
    ''' "frmImportgalnoFenData.btnCancel_Click".
    ''' </summary>
    Private Const cMyClass As String = "frmImportgalnoFenData."
    Private m_SourceConnectionString As String

    Public Property SourceConnectionString() As String
        Get
            Return m_SourceConnectionString
        End Get
        Set(ByVal value As String)
            m_SourceConnectionString = value
        End Set
    End Property

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        ' Esc also reaches this handler, because the form's CancelButton is btnCancel. Hiding
        ' rather than disposing keeps the form's properties readable by the caller.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnSelectDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectDatabase.Click
        Trace.WriteLine(cMyClass & "btnSelectDatabase_Click")
        Dim dlgResult As DialogResult
        Dim frmOpenDB As frmOpenDatabase = Nothing
        Dim dir As String

        Try
            ' Set start directory to where 6.3.4 databases are.
            frmOpenDB = New frmOpenDatabase
            ' When the install folder value is non-empty, the database folder value is appended,
            ' e.g. "C:\App" becomes "C:\App\Data". Otherwise the picker starts in the user base
            ' Databases folder.
            dir = Utils.GetRegValue("SOFTWARE\galnoFen\v6\Directories\InstallFolder", "")
            If Not dir Is Nothing AndAlso dir.Length > 0 Then
                dir &= "\" & Utils.GetRegValue("SOFTWARE\galnoFen\v6\Directories\DatabaseFolder", "")
            Else
                dir = UserSettings.UserBase & "\Databases"
            End If
            frmOpenDB.InitialDirectory = dir
            frmOpenDB.CreateDB = False
            dlgResult = frmOpenDB.ShowDialog(Me)

            ' Display database as text.
            lblDataSource1.Text = ""         'Provider
            lblDataSource2.Text = ""         'Data source/File name
            m_SourceConnectionString = Nothing
            btnImport.Enabled = False

            If dlgResult = DialogResult.OK Then
                Trace.WriteLine(cMyClass & "btnSelectDatabase_Click Open Database")

                Dim connectionString As String = Nothing
                Dim FileName As String
                Select Case frmOpenDB.DBTypeSelected
                    Case frmOpenDatabase.dbType.Jet
                        lblDataSource1.Text = "Jet/Access Database"
                        lblDataSource2.Text = ""
                        FileName = frmOpenDB.JetFileName
                        ' A bare file name is resolved against the user base and databases folder,
                        ' e.g. "old.mdb" becomes UserBase\DatabasesFolder\old.mdb. The result is
                        ' written back to the picker so the two agree.
                        If IO.Path.GetDirectoryName(frmOpenDB.JetFileName) = "" Then
                            FileName = UserSettings.UserBase & "\" & UserSettings.DatabasesFolder & "\" & FileName
                            frmOpenDB.JetFileName = FileName
                        End If
                        lblDataSource2.Text = FileName

                        ' Single quotes are doubled because the path sits inside quotes, so
                        ' O'Brien.mdb becomes 'O''Brien.mdb'.
                        connectionString = "Provider='Microsoft.Jet.OLEDB.4.0';" & _
                             "Data Source='" & FileName.Replace("'", "''") & "';" & _
                             "User ID=Admin;" & _
                             "Password=;"

                    Case frmOpenDatabase.dbType.SQL
                        lblDataSource1.Text = "Microsoft SQL Server"
                        lblDataSource2.Text = "Data Source='" & frmOpenDB.SQLServerName & "' Initial Catalog='" & frmOpenDB.SQLDatabaseName & "'"
                        connectionString = "Provider='SQLOLEDB';" & _
                               "Data Source='" & frmOpenDB.SQLServerName.Replace("'", "''") & "';" & _
                                  "Initial Catalog='" & frmOpenDB.SQLDatabaseName.Replace("'", "''") & "';"

                        ' Integrated security uses the current Windows account. Otherwise the user
                        ' name and the password, passed through Utils.EnDeCrypt, are added.
                        If frmOpenDB.SQLSecurityToUse = frmOpenDatabase.SQLSecurityMode.Integrated Then
                            connectionString &= "integrated security=SSPI;"
                        Else
                            connectionString &= "user id='" & frmOpenDB.SQLUserName.Replace("'", "''") & "';"
                            connectionString &= "password=" & Utils.EnDeCrypt(frmOpenDB.SQLPassword) & ";"
                        End If

                    ' MSDE always uses the instance named galnoFen on this computer, with a
                    ' fixed catalog and the sa login.
                    Case frmOpenDatabase.dbType.MSDE
                        lblDataSource1.Text = "Microsoft Desttop Engine (MSDE)"
                        lblDataSource2.Text = "Data Source='" & SystemInformation.ComputerName & "\galnoFen' Initial Catalog='GALNOFENSQL'"
                        connectionString = "Provider='SQLOLEDB';" & _
                              "Data Source='" & SystemInformation.ComputerName & "\galnoFen';" & _
                              "Initial Catalog='GALNOFENSQL';user id=sa;password=" & Utils.EnDeCrypt("<MSDE_SA_PASSWORD>") & ";"
                End Select
                ' The connection string is stored only on this OK path, which is also the only
                ' place Import is enabled.
                m_SourceConnectionString = connectionString

                ' Focus moves to Import, which is also the form's AcceptButton, so Enter confirms.
                btnImport.Enabled = True
                btnImport.Focus()
            End If


        Catch ex As Exception
            ' Any failure is logged and swallowed, and the dialog stays open for another attempt.
            Utils.LogError(cMyClass & "btnSelectDatabase_Click", ex, False)
        Finally
            If Not frmOpenDB Is Nothing Then
                frmOpenDB.Dispose()
            End If
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Trace.WriteLine(cMyClass & "btnImport_Click")
        Try
            Trace.WriteLine(cMyClass & "btnImport_Click")
            ' Setting OK and hiding returns control to the ShowDialog caller, which then reads
            ' SourceConnectionString.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnImport_Click", ex, False)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            ' Opens the help file named in the user settings, with this form as the parent.
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub
End Class
