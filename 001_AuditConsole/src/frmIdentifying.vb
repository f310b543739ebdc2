Option Strict Off
Option Explicit On 

Public Class frmIdentifying

    ''' <summary>
    ''' Prefix joined to method names in the Utils.LogError calls, so each logged error names the
    ''' method it came from.
    ''' </summary>
    Const cMyClass As String = "frmIdentifying."

    Private Const cDummyManufacture As String = ""
    ''' <summary>
    ''' These four constants name the software package that files recorded as non-identifying are
    ''' filed under; Load looks it up or creates it through Utils.GetOrAddSWPackage.
    ''' </summary>
    Private Const cDummyPackageName As String = "Manual resolved v7 Non-Identifying"
    Private Const cDummyMajorVersion As String = "0"
    Private Const cDummyMinorVersion As String = "0"

    ''' <summary>
    ''' Holds the package ID from that lookup and is used as the AID of every non-identifying
    ''' insert; it stays -1 until Load reaches its last step.
    ''' </summary>
    Private m_DummyAID As Integer = -1

    ''' <summary>
    ''' Database access used by Load, the update loop and the package dialog; the caller must set it
    ''' before the form is shown, since Load queries it straight away.
    ''' </summary>
    Public db As DBAccess
    ''' <summary>
    ''' Rows bound to the grid. Other methods read them by column position: 0 is the tick flag, 8
    ''' the Win32FilesFound RowID and 9 the chosen package ID.
    ''' </summary>
    Dim m_dt As DataTable
    Dim m_MainGridColor As Color = Nothing
    Dim m_AltGridColor As Color = Nothing
    ''' <summary>
    ''' Chooses identifying or non-identifying mode; it is read in Load and again on every cell
    ''' click.
    ''' </summary>
    Dim m_Identifying As Boolean

    ''' <summary>
    ''' Must be set before the form loads, because Load reads it to set the first column's caption
    ''' and the title suffix.
    ''' </summary>
    Public WriteOnly Property Identifying() As Boolean
        Set(ByVal Value As Boolean)
            m_Identifying = Value
        End Set
    End Property

    ''' <summary>
    ''' Applies the colour to the grid at once and also stores it, so Load can apply it again after
    ''' binding the data.
    ''' </summary>
    Public WriteOnly Property MainGridColor() As Color
        Set(ByVal Value As Color)
            m_MainGridColor = Value
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
        End Set
    End Property

    Public WriteOnly Property AltGridColor() As Color
        Set(ByVal Value As Color)
            m_AltGridColor = Value
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmIdentifying_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("frmIdentifying.frmIdentifying_Load")
        Try
            ' Lists files from Win32FilesFound joined to their Asset by AID, keeping only rows
            ' whose Common and PAID fields are 0. Every row starts with 0 in the tick column and
            ' -1 as package ID, which the update loop takes to mean no package was chosen.
            ' Ordering by asset and then path keeps each computer's files together.
            Dim sSQL As String = "SELECT 0 AS [NON-ID], Asset.AssetID AS [Asset ID]" & _
            ",Win32FilesFound.Win32FilesFoundFileName AS [File name]" & _
            ", Win32FilesFound.Win32FilesFoundSize AS [File size]" & _
            ", Win32FilesFound.Win32FilesFoundFilePath AS [File path]" & _
            ", Win32FilesFound.Win32FilesFoundProductName AS Product" & _
            ", Win32FilesFound.Win32FilesFoundVersion AS Version" & _
            ", Win32FilesFound.Win32FilesFoundCompanyName AS Company" & _
            ", Win32FilesFound.RowID AS RowID" & _
            ", -1 AS SWPacAID" & _
            " FROM Asset, Win32FilesFound" & _
            " WHERE (((Win32FilesFound.Win32FilesFoundCommon) = 0) And ((Win32FilesFound.Win32FilesFoundPAID) = 0) And ((Asset.AID) = [Win32FilesFound].[AID]))" & _
            " ORDER BY Asset.AssetID, Win32FilesFound.Win32FilesFoundFilePath;"
            m_dt = New DataTable
            db.FillDataTable(sSQL, m_dt)
            ' Binding comes first because the layout settings below address the band's columns by
            ' index, and those columns exist only once the table is bound.
            UltraGrid1.DataSource = m_dt

            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
            UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
            ' Users can't edit cells directly; ticks change only through the BeforeCellActivate
            ' handler, which sets column 0 in code.
            UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            UltraGrid1.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
            ' Shows the numeric tick column as a check box.
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox
            UltraGrid1.DisplayLayout.Appearances.Add("Format1")
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Layout.Override.CellAppearance = UltraGrid1.DisplayLayout.Appearances("Format1")
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Width = 50
            UltraGrid1.DisplayLayout.Bands(0).Columns(1).Width = 120
            UltraGrid1.DisplayLayout.Bands(0).Columns(2).Width = 120
            UltraGrid1.DisplayLayout.Bands(0).Columns(3).Width = 120
            UltraGrid1.DisplayLayout.Bands(0).Columns(4).Width = 120
            UltraGrid1.DisplayLayout.Bands(0).Columns(5).Width = 120
            UltraGrid1.DisplayLayout.Bands(0).Columns(6).Width = 120
            UltraGrid1.DisplayLayout.Bands(0).Columns(7).Width = 120
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            UltraGrid1.DisplayLayout.Bands(0).Columns(1).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            UltraGrid1.DisplayLayout.Bands(0).Columns(2).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            UltraGrid1.DisplayLayout.Bands(0).Columns(3).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            UltraGrid1.DisplayLayout.Bands(0).Columns(4).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            UltraGrid1.DisplayLayout.Bands(0).Columns(5).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            UltraGrid1.DisplayLayout.Bands(0).Columns(6).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            UltraGrid1.DisplayLayout.Bands(0).Columns(7).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            ' RowID and package ID are hidden from view but stay in the bound table for the update
            ' loop.
            UltraGrid1.DisplayLayout.Bands(0).Columns(8).Hidden = True
            UltraGrid1.DisplayLayout.Bands(0).Columns(9).Hidden = True

            ' Only the caption and title change here. The real difference between the modes is in
            ' BeforeCellActivate, where identifying mode asks for a package before ticking.
            If m_Identifying Then
                UltraGrid1.DisplayLayout.Bands(0).Columns(0).Header.Caption = "ID"
                ' The suffix is added to the designer's title, giving for example "Add software
                ' dictionary (Identifying)".
                Me.Text = Me.Text + " (Identifying)"
            Else
                UltraGrid1.DisplayLayout.Bands(0).Columns(0).Header.Caption = "NON-ID"
                Me.Text = Me.Text + " (Non Identifying)"
            End If

            ' Runs last, so an exception anywhere above skips it and leaves m_DummyAID at -1.
            m_DummyAID = Utils.GetOrAddSWPackage(db, cDummyManufacture, cDummyPackageName, cDummyMajorVersion, cDummyMinorVersion, 0, Nothing)
            If m_DummyAID < 0 Then btnUpdate.Enabled = False
        Catch ex As Exception
            Utils.LogError(cMyClass & "frmIdentifying_Load", ex, False)
            btnUpdate.Enabled = False
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmIdentifying.btnCancel_Click")
        ' Hides instead of closing, so the caller can still read DialogResult from the instance;
        ' nothing is written to the database.
        DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Trace.WriteLine("frmIdentifying.btnUpdate_Click")
        Try
            Dim i As Integer = 0
            ' Walks the bound table rather than the grid rows, so the user's sort order has no
            ' effect on which rows are saved.
            For Each dr As DataRow In m_dt.Rows
                ' Only rows whose tick column holds a positive value are saved; rows never clicked
                ' keep the query's 0.
                If CType(dr.Item(0), Integer) > 0 Then
                    ' RowID links back to the Win32FilesFound row. That row is read again below to
                    ' get fields the grid doesn't show, such as Magic, InternalName and
                    ' OriginalFileName.
                    Dim RID As Integer = CType(dr.Item(8), Integer)
                    Dim PkgID As Integer = CType(dr.Item(9), Integer)
                    Dim sSQL As String
                    Dim uFileName As String
                    Dim uFileSize As String
                    Dim uFileMagic As String
                    Dim uCompanyName As String
                    Dim uInternalName As String
                    Dim uOriginalFileName As String
                    Dim uProductName As String
                    Dim uProductVersion As String
                    Dim uFilePath As String

                    sSQL = "SELECT [Win32FilesFoundFileName],[Win32FilesFoundSize],[Win32FilesFoundMagic],[Win32FilesFoundCompanyName],[Win32FilesFoundInternalName],[Win32FilesFoundOriginalName],[Win32FilesFoundProductName],[Win32FilesFoundProductVersion],[Win32FilesFoundFilePath]" & _
                           " FROM Win32FilesFound WHERE RowID = " & RID
                    Dim dt As New DataTable
                    db.FillDataTable(sSQL, dt)
                    ' Any result other than exactly one match is traced and the row is skipped, so
                    ' a missing or duplicated RowID never produces an insert.
                    If dt.Rows.Count = 1 Then
                        ' Each null field becomes an empty string, so the Replace calls and the
                        ' SQL text below never act on DBNull.
                        If dt.Rows(0).IsNull(0) Then
                            uFileName = ""
                        Else
                            uFileName = CStr(dt.Rows(0).Item(0))
                        End If
                        If dt.Rows(0).IsNull(1) Then
                            uFileSize = ""
                        Else
                            uFileSize = CStr(dt.Rows(0).Item(1))
                        End If
                        If dt.Rows(0).IsNull(2) Then
                            uFileMagic = ""
                        Else
                            uFileMagic = CStr(dt.Rows(0).Item(2))
                        End If
                        If dt.Rows(0).IsNull(3) Then
                            uCompanyName = ""
                        Else
                            uCompanyName = CStr(dt.Rows(0).Item(3))
                        End If
                        If dt.Rows(0).IsNull(4) Then
                            uInternalName = ""
                        Else
                            uInternalName = CStr(dt.Rows(0).Item(4))
                        End If
                        If dt.Rows(0).IsNull(5) Then
                            uOriginalFileName = ""
                        Else
                            uOriginalFileName = CStr(dt.Rows(0).Item(5))
                        End If
                        If dt.Rows(0).IsNull(6) Then
                            uProductName = ""
                        Else
                            uProductName = CStr(dt.Rows(0).Item(6))
                        End If
                        If dt.Rows(0).IsNull(7) Then
                            uProductVersion = ""
                        Else
                            uProductVersion = CStr(dt.Rows(0).Item(7))
                        End If
                        If dt.Rows(0).IsNull(8) Then
                            uFilePath = ""
                        Else
                            uFilePath = CStr(dt.Rows(0).Item(8))
                        End If

                        ' PkgID is 0 or more only when the package dialog returned OK for this
                        ' row; otherwise it still holds the query's -1. Example: a file ticked in
                        ' identifying mode against package 42 is inserted with AID 42, Identifying
                        ' 1 and ManPacSent 0, while a file ticked in non-identifying mode keeps -1
                        ' and takes the else branch.
                        If PkgID >= 0 Then
                            ' Single quotes in each value are doubled so they survive inside the
                            ' quoted SQL literals. The file name alone is passed through
                            ' Utils.EnDeCrypt before that.
                            sSQL = "INSERT INTO SWSignatureData(" & _
                                    "[AID], " & _
                                    "[FileName], " & _
                                    "[Size], " & _
                                    "[Magic], " & _
                                    "[CompanyName]," & _
                                    "[InternalName]," & _
                                    "[OriginalFileName]," & _
                                    "[ProductName]," & _
                                    "[ProductVersion]," & _
                                    "[FilePath], " & _
                                    "[Identifying], " & _
                                    "[Source], " & _
                                    "[ManResolveFlag], " & _
                                    "[ManPacSent]" & _
                                    ") VALUES(" & _
                                    PkgID & ",'" & _
                                    Utils.EnDeCrypt(uFileName).Replace("'", "''") & "', '" & _
                                    uFileSize.Replace("'", "''") & "', '" & _
                                    uFileMagic.Replace("'", "''") & "', '" & _
                                    uCompanyName.Replace("'", "''") & "', '" & _
                                    uInternalName.Replace("'", "''") & "', '" & _
                                    uOriginalFileName.Replace("'", "''") & "', '" & _
                                    uProductName.Replace("'", "''") & "', '" & _
                                    uProductVersion.Replace("'", "''") & "', '" & _
                                    uFilePath.Replace("'", "''") & "', " & _
                                    "1, 'U', 1, 0)"
                            ' A failed insert is traced together with its SQL, and the loop moves
                            ' on, so one bad row doesn't stop the others from being saved.
                            Try
                                db.ExecuteNonQuery(sSQL)
                            Catch exIN1 As Exception
                                Trace.WriteLine("frmIdentifying.btnUpdate_Click SQL ->" & sSQL)
                                Trace.WriteLine("frmIdentifying.btnUpdate_Click Err " & exIN1.Message)
                            End Try
                        Else
                            ' Same columns as the insert above, but the row is filed under
                            ' m_DummyAID with Identifying 0 and ManPacSent 1.
                            sSQL = "INSERT INTO SWSignatureData(" & _
                                   "[AID], " & _
                                   "[FileName], " & _
                                   "[Size], " & _
                                   "[Magic], " & _
                                   "[CompanyName]," & _
                                   "[InternalName]," & _
                                   "[OriginalFileName]," & _
                                   "[ProductName]," & _
                                   "[ProductVersion]," & _
                                   "[FilePath], " & _
                                   "[Identifying], " & _
                                   "[Source], " & _
                                   "[ManResolveFlag], " & _
                                   "[ManPacSent]" & _
                                   ") VALUES(" & _
                                   m_DummyAID & ",'" & _
                                   Utils.EnDeCrypt(uFileName).Replace("'", "''") & "', '" & _
                                   uFileSize.Replace("'", "''") & "', '" & _
                                   uFileMagic.Replace("'", "''") & "', '" & _
                                   uCompanyName.Replace("'", "''") & "', '" & _
                                   uInternalName.Replace("'", "''") & "', '" & _
                                   uOriginalFileName.Replace("'", "''") & "', '" & _
                                   uProductName.Replace("'", "''") & "', '" & _
                                   uProductVersion.Replace("'", "''") & "', '" & _
                                   uFilePath.Replace("'", "''") & "', " & _
                                   "0, 'U', 1, 1)"
                            Try
                                db.ExecuteNonQuery(sSQL)
                            Catch exIN1 As Exception
                                Trace.WriteLine("frmIdentifying.btnUpdate_Click SQL ->" & sSQL)
                                Trace.WriteLine("frmIdentifying.btnUpdate_Click Err " & exIN1.Message)
                            End Try
                        End If
                    Else
                        Trace.WriteLine("frmIdentifying.btnUpdate_Click Err RowCount = " & dt.Rows.Count)
                    End If
                End If
                i += 1
            Next
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnUpdate_Click", ex, False)
        End Try

        ' OK is returned whether or not the loop finished, because errors here are only logged or
        ' traced.
        DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Any click that activates a cell toggles that row's tick, whichever column was clicked, and
    ''' makes that row the only selected one.
    ''' </summary>
    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate
        Dim iOldRow As Integer = e.Cell.Row.Index
        Trace.WriteLine("frmIdentifying.UltraGrid1_BeforeCellActivate Row " & iOldRow)
        Try
            UltraGrid1.Selected.Rows.Clear()
            UltraGrid1.Rows(iOldRow).Selected = True
            Dim booNewVal As Boolean
            ' Reads the tick before changing it, so booNewVal holds the row's current state, not
            ' the new one.
            booNewVal = CBool(UltraGrid1.Rows(iOldRow).Cells(0).Value)
            ' In identifying mode, ticking a row first asks which package the file identifies, and
            ' cancelling the dialog leaves the row unticked. Unticking, and every click in
            ' non-identifying mode, just flips the value.
            If m_Identifying And Not (booNewVal) Then
                Dim iNewPkgID As Integer
                Using frm As New frmAddSoftwareDictionaryRecord
                frm.db = db
                frm.ShowDialog()
                If frm.DialogResult = DialogResult.OK Then
                    UltraGrid1.Rows(iOldRow).Cells(0).Value = Not (booNewVal)
                    ' Looks up or creates the package from the dialog's fields and stores its ID
                    ' in hidden column 9, where the update loop reads it.
                    iNewPkgID = Utils.GetOrAddSWPackage(db, frm.Manufacture, frm.PackageName, frm.MajorVersion, frm.MinorVersion, frm.ProtectedPackage, Nothing)
                    UltraGrid1.Rows(iOldRow).Cells(9).Value = iNewPkgID
                End If
                End Using
            Else
                UltraGrid1.Rows(iOldRow).Cells(0).Value = Not (booNewVal)
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraGrid1_BeforeCellActivate", ex, False)
        End Try

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine("frmIdentifying.btnHelp_Click")
        Try
            ' The help file name comes from UserSettings; a failure to open it is logged rather
            ' than shown.
            System.Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    Private Sub frmIdentifying_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The designer sets KeyPreview, so F1 reaches this handler even while the grid has focus.
        If e.KeyCode = Keys.F1 Then
            Try
                System.Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Utils.LogError(cMyClass & "frmIdentifying_KeyDown", ex, False)
            End Try
        End If
    End Sub

End Class
