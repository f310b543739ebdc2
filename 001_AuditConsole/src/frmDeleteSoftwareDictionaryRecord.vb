''' <summary>
''' Lists software dictionary entries in a grid with a checkbox column and deletes the checked ones
''' from the database. The Identifying flag picks both the query in Load and the delete path in
''' btnDelete_Click. The delete path reads the same column positions that Load laid out: 0 is the
''' delete flag, 1 is the name, and the key is the AID at 5 or the RowID at 4. m_dt is shared by
''' loading, the grid binding and deleting, so ticks set in the grid reach the delete loop through
''' it. The caller supplies db, Identifying and the grid colours before showing the form, then reads
''' DialogResult: OK after a delete pass, Cancel on cancel.
''' </summary>
Public Class frmDeleteSoftwareDictionaryRecord

#Region "Private Declarations"

    Private Const cMyClass As String = "frmDeleteSoftwareDictionaryRecord."
    ''' <summary>
    ''' Must be assigned before the form loads, because Load and the delete pass both use it without
    ''' a check.
    ''' </summary>
    Public db As DBAccess
    ''' <summary>
    ''' Bound to the grid in Load and walked again on delete, so it carries the delete flags the
    ''' user toggles.
    ''' </summary>
    Private m_dt As DataTable
    Private m_MainGridColor As Color = Nothing
    Private m_AltGridColor As Color = Nothing
    ''' <summary>
    ''' Has to be set before the form is shown, since Load builds its query and column layout from
    ''' it.
    ''' </summary>
    Private m_Identifying As Boolean

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Properties"
    WriteOnly Property Identifying() As Boolean
        Set(ByVal Value As Boolean)
            m_Identifying = Value
        End Set
    End Property

    ''' <summary>
    ''' Applied to the grid at once and also stored so that Load can reapply it after binding, so
    ''' setting it before the form loads is enough.
    ''' </summary>
    WriteOnly Property MainGridColor() As Color
        Set(ByVal Value As Color)
            m_MainGridColor = Value
            Me.UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
        End Set
    End Property
    WriteOnly Property AltGridColor() As Color
        Set(ByVal Value As Color)
            m_AltGridColor = Value
            Me.UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
        End Set
    End Property

#End Region

#Region "Private Methods"

    Private Sub frmDeleteSoftwareDictionaryRecord_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine(cMyClass & "frmDeleteSoftwareDictionaryRecord_Load")
        Try
            Dim SQLstr As String
            If m_Identifying Then
                ' Because of the inner join, a package with several identifying signatures appears
                ' once per matching signature row; AID comes last at column 5 and is the key used
                ' for the delete.
                SQLstr = "SELECT 0 AS [Delete Entry], CryPackage AS [Package Name], " _
                    & " Company AS Manufacture, " _
                    & "MajorVersion AS [Major Version], " _
                    & "MinorVersion AS [Minor Version], " _
                    & "SWPackage.AID as AID " _
                    & "FROM SWPackage INNER JOIN SWSignatureData ON SWPackage.AID = SWSignatureData.AID " _
                    & "WHERE SWSignatureData.Identifying=1"
            Else
                ' Lists the signature rows directly; RowID sits at column 4 and is the key for
                ' deleting that single row.
                SQLstr = "SELECT 0 AS [Delete Entry], [FileName] AS [File Name], [Size] as [File size], [Magic] AS [File magic], [RowID] " _
                    & "FROM SWSignatureData WHERE Identifying = " & 0
            End If

            m_dt = New DataTable
            db.FillDataTable(SQLstr, m_dt)

            ' Column 1 of every row, whichever query ran, is replaced by Utils.EnDeCrypt of its
            ' value; a null becomes an empty string first, so the call always receives a string.
            For Each dr As DataRow In m_dt.Rows
                Dim CryPackageDecrypted As String
                If dr.IsNull(1) Then
                    CryPackageDecrypted = ""
                Else
                    CryPackageDecrypted = dr.Item(1)
                End If
                dr.Item(1) = Utils.EnDeCrypt(CryPackageDecrypted)
            Next

            Me.UltraGrid1.DataSource = m_dt
            With Me.UltraGrid1.DisplayLayout.Override
                Me.UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
                Me.UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
                Me.UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
                Me.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
                Me.UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
                Me.UltraGrid1.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
            End With

            ' The literal 0 column is shown as a checkbox; with AllowUpdate False the user cannot
            ' edit it directly, so the flag changes only through UltraGrid1_BeforeCellActivate.
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox
            Me.UltraGrid1.DisplayLayout.Appearances.Add("Format1")
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).Layout.Override.CellAppearance = _
                Me.UltraGrid1.DisplayLayout.Appearances("Format1")
            ' Widths are set for columns 0 to 4 only; the extra key column in identifying mode is
            ' hidden below.
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).Width = 80
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(1).Width = 180
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(2).Width = 100
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(3).Width = 100
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(4).Width = 100
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(1).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(2).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(3).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(4).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left

            'Best to hide these columns rather than them disappearing,
            'they disappear from the GUI when the data is bound to 
            'the datasource ie at Me.UltraGrid1.DataSource = ds
            If m_Identifying Then
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns(5).Hidden = True
            Else
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns(4).Hidden = True
            End If

            ' Appends to the current title each time Load runs.
            If m_Identifying Then
                Me.Text = Me.Text & " (Identifying)"
            Else
                Me.Text = Me.Text & " (Non Identifying)"
            End If
        Catch ex As Exception
            LogError(cMyClass & "frmDeleteSoftwareDictionaryRecord_Load", ex, False)
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Trace.WriteLine(cMyClass & "btnDelete_Click")
        'Do the delete
        Try
            Dim DeleteEntry As Integer
            Dim AID As Integer
            Dim CryPackageDecrypted As String
            Dim RowID As Integer

            ' Rows are deleted one at a time; if a statement throws, the error is logged, the
            ' dialog stays open, and deletes already run stay done.
            For Each dr As System.Data.DataRow In m_dt.Rows
                DeleteEntry = dr.Item(0)
                ' Only rows whose flag reads 1 are deleted; an untouched row keeps the 0 from the
                ' query.
                If CInt(dr.Item(0)) = 1 Then 'Delete the row from the DB
                    If m_Identifying Then
                        ' A null AID maps to -1, which skips the delete below; EnDeCrypt on column
                        ' 1 is used here only for the trace message.
                        If dr.IsNull(5) Then
                            AID = -1
                        Else
                            AID = dr.Item(5)
                        End If
                        If dr.IsNull(1) Then
                            CryPackageDecrypted = ""
                        Else
                            CryPackageDecrypted = Utils.EnDeCrypt(dr.Item(1))
                        End If
                        Trace.WriteLine(cMyClass & "btnDelete_Click Delete '" & CryPackageDecrypted & "' AID = " & AID)
                        If AID >= 0 Then
                            DeleteSWPackage(db, AID)
                        End If
                    Else
                        ' A null RowID becomes -1, and the DELETE still runs with that value.
                        If dr.IsNull(4) Then
                            RowID = -1
                        Else
                            RowID = dr.Item(4)
                        End If
                        Trace.WriteLine(cMyClass & "btnDelete_Click Delete RowID " & RowID)
                        db.ExecuteNonQuery("DELETE FROM SWSignatureData WHERE RowID = " & RowID)
                    End If
                End If
            Next

            ' The form is hidden rather than closed, leaving DialogResult readable by the code
            ' that showed it.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        Catch ex As Exception
            LogError(cMyClass & "btnDelete_Click", ex, False)
        End Try
    End Sub

    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate
        ' Activating any cell of a row, not only the checkbox, flips that row's flag; for example,
        ' a flag of 0 reads as False and is set to True.
        Dim iRow As Integer = e.Cell.Row.Index
        Trace.WriteLine(cMyClass & "UltraGrid1_BeforeCellActivate Row " & iRow)
        Try
            'Change the state of the DeleteFlag - ie check or uncheck it
            Me.UltraGrid1.Selected.Rows.Clear()
            Me.UltraGrid1.Rows.Item(iRow).Selected = True

            Dim DeleteFlag As Boolean = CBool(Me.UltraGrid1.Rows.Item(iRow).Cells.Item(0).Value)
            Me.UltraGrid1.Rows.Item(iRow).Cells.Item(0).Value = Not DeleteFlag


        Catch ex As Exception
            LogError(cMyClass & "UltraGrid1_BeforeCellActivate", ex, False)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    Private Sub frmDeleteSoftwareDictionaryRecord_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F1 opens the same help file as the Help button.
            If e.KeyCode = Keys.F1 Then
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            End If
        Catch ex As Exception
            LogError(cMyClass & "frmDeleteSoftwareDictionaryRecord_KeyDown", ex, False)
        End Try
    End Sub

#End Region

End Class
