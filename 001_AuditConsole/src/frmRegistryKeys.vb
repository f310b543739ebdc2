Option Strict On
Imports Infragistics.Win.UltraWinGrid

Partial Public Class frmRegistryKeys

    ''' <summary>
    ''' Prefix for every Trace and Utils.LogError message, so entries read like
    ''' "frmRegistryKeys.btnAdd_Click" and can be traced back to the method that wrote them.
    ''' </summary>
    Private Const cMyClass As String = "frmRegistryKeys."

    ''' <summary>
    ''' Zero-based index of the last visible column (Sub key value). The Tab handler wraps to column
    ''' 0 once it passes this column, so the cursor never lands on the hidden RowID column 3.
    ''' </summary>
    Private Const cMaxColumnNum As Integer = 2

    ''' <summary>
    ''' Must be assigned by the caller before the form loads. Load reads the table through it and
    ''' UpdateChanges writes through it. If it is missing, Load's exception is caught and logged,
    ''' and the grid is not bound.
    ''' </summary>
    Public db As DBAccess

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Writes straight into the grid's layout override, so the colour takes effect whether it is
    ''' set before or after Load.
    ''' </summary>
    Public WriteOnly Property MainGridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            Me.UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = Value
        End Set
    End Property
    Public WriteOnly Property AltGridColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            Me.UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = Value
        End Set
    End Property
    ''' <summary>
    ''' Bound table behind the grid. The RowState of each row (Added, Modified or Deleted) is the
    ''' only record of pending edits, and UpdateChanges turns those states into SQL statements.
    ''' </summary>
    Private m_dtRegKeys As DataTable

    ''' <summary>
    ''' Grid columns are configured by position. The SELECT order fixes column 0 = hive, 1 = name, 2
    ''' = value and 3 = RowID, and btnAdd and UpdateChanges rely on the same indexes.
    ''' </summary>
    Private Sub frmRegistryKeys_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_dtRegKeys = New DataTable("RegKeys")
            ' The aliases become the column header captions that AllFieldsHaveValues matches on.
            ' ORDER BY 1,2 sorts by hive, then by sub key name.
            Dim ssql As String = "SELECT RegistryHive AS [Registry hive], SubKeyName AS [Sub key name], SubKeyValue AS [Sub key value], RowID " & _
                 "FROM ctlRegKeysToCollect ORDER BY 1,2"

            ' m_dtRegKeys is created before this call, so it is not Nothing even when filling
            ' fails.
            db.FillDataTable(ssql, m_dtRegKeys)
            Me.UltraGrid1.DataSource = m_dtRegKeys

            Dim valuelistRegHive As Infragistics.Win.ValueList
            ' Restricts the hive column to five enum names. RegistryHive.LocalMachine.ToString
            ' gives "LocalMachine", so those names are what gets stored in RegistryHive.
            valuelistRegHive = Me.UltraGrid1.DisplayLayout.ValueLists.Add("VL1")
            With valuelistRegHive
                .ValueListItems.Add(Microsoft.Win32.RegistryHive.ClassesRoot.ToString)
                .ValueListItems.Add(Microsoft.Win32.RegistryHive.CurrentConfig.ToString)
                .ValueListItems.Add(Microsoft.Win32.RegistryHive.CurrentUser.ToString)
                .ValueListItems.Add(Microsoft.Win32.RegistryHive.LocalMachine.ToString)
                .ValueListItems.Add(Microsoft.Win32.RegistryHive.Users.ToString)
            End With

            ' DropDownList lets the user pick a hive from the list but not type free text.
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).ValueList = valuelistRegHive

            Me.UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
            Me.UltraGrid1.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide

            Me.UltraGrid1.DisplayLayout.Appearances.Add("Format1")
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).Layout.Override.CellAppearance = Me.UltraGrid1.DisplayLayout.Appearances.Item("Format1")
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).Width = 100

            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(1).Width = 300

            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(2).Width = 150

            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(3).Width = 70
            ' RowId is an invisible column needed for updating edited and deleted rows
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(3).Hidden = True

            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(1).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(2).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left

            ' Set the MaxSelectedCells and MaxSelectedRows
            Me.UltraGrid1.DisplayLayout.Override.MaxSelectedCells = 1
            ' With one selected cell and one selected row at most, ActiveRow is the only row that
            ' the Delete paths act on.
            Me.UltraGrid1.DisplayLayout.Override.MaxSelectedRows = 1


            ' Prevent the user from moving and swapping columns with the mouse


            Me.UltraGrid1.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
            Me.UltraGrid1.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed

            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(0).Header.Enabled = False
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(1).Header.Enabled = False
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(2).Header.Enabled = False
            Me.UltraGrid1.DisplayLayout.Bands(0).Columns(3).Header.Enabled = False

            ' Sets the initial OK state and status text. An empty table passes validation, so OK
            ' starts enabled.
            Me.btnOK.Enabled = AllFieldsHaveValues()
            UpdateAddDelete()

        Catch ex As Exception
            Utils.LogError(cMyClass & "frmRegistryKeys_Load", ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing is written to the database on Cancel, and grid edits are not saved.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Adds the row to the DataTable rather than through the grid, so every cell starts with a
    ''' value.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Trace.WriteLine(cMyClass & "btnAdd_Click")
            ' Do not use Me.UltraGrid1.DisplayLayout.Bands(0).AddNew
            ' as this displays a new empty row that has to be completed
            ' instead use the following
            ' Using defaults for the add
            Dim myrow As DataRow
            myrow = m_dtRegKeys.NewRow
            ' Hive defaults to LocalMachine, and name and value start empty, so
            ' AllFieldsHaveValues fails and OK stays disabled until both are typed. RowID -1 keeps
            ' the row out of the DELETE and UPDATE passes, which only act on RowID >= 0.
            myrow(0) = Microsoft.Win32.RegistryHive.LocalMachine.ToString
            myrow(1) = ""
            myrow(2) = ""
            myrow(3) = -1
            m_dtRegKeys.Rows.Add(myrow)
            ' Clears the row highlight. The next step assumes the new row is the grid's last row
            ' and makes its Sub key name cell active.
            Me.UltraGrid1.Selected.Rows.Clear()

            '   Set cell focus to the second column  
            Me.UltraGrid1.ActiveCell() = Me.UltraGrid1.Rows(Me.UltraGrid1.Rows.Count - 1).Cells(1)


            ' Opens that cell for typing immediately.
            Me.UltraGrid1.PerformAction(UltraGridAction.EnterEditMode)
            Me.btnOK.Enabled = AllFieldsHaveValues()
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnAdd_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes through the underlying DataRow. A row loaded from the database becomes Deleted and
    ''' keeps its original RowID for UpdateChanges, while a row added in this session is removed
    ''' outright and produces no SQL.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Trace.WriteLine(cMyClass & "btnDelete_Click")
            'Properly Delete Row i.e. save rowid for updating rows
            Dim iRow As Integer = Me.UltraGrid1.ActiveRow.Index
            If iRow >= 0 Then
                ' With a DataTable as DataSource, each grid row's ListObject is a DataRowView over
                ' its DataRow.
                Dim drv As DataRowView = TryCast(Me.UltraGrid1.ActiveRow.ListObject, DataRowView)
                If drv IsNot Nothing Then
                    drv.Row.Delete()
                End If

            End If
            ' Must do a DoEvents to reset the button status
            ' when deleting the last row
            Application.DoEvents()
            ' Refreshes the buttons after the delete, because the active row may have gone.
            UpdateAddDelete()
            Me.btnOK.Enabled = AllFieldsHaveValues()
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnDelete_Click", ex)
        End Try

    End Sub

    ''' <summary>
    ''' UpdateChanges catches and logs its own exceptions, so DialogResult becomes OK whenever
    ''' validation passes, even if a statement failed.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine(cMyClass & "btnOK_Click")
        ' Dont move on unless fields complete
        If Me.AllFieldsHaveValues Then
            Me.UpdateChanges()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Walks every cell of every row in grid order and stops at the first cell with empty Text. It
    ''' reports that cell's column in the status bar and returns False; it returns True only if no
    ''' cell is empty. Example: a fresh Add row reads "LocalMachine", "", "", "-1", so the walk
    ''' stops at column 1, shows "Sub key name not set" and returns False. Because of the early
    ''' assignment, an exception also yields False.
    ''' </summary>
    Private Function AllFieldsHaveValues() As Boolean
        Try
            AllFieldsHaveValues = False
            Dim cel As UltraGridCell
            Dim row As UltraGridRow
            For Each row In Me.UltraGrid1.Rows
                For Each cel In row.Cells
                    If cel.Text.Length = 0 Then
                        Dim header As String = cel.Column.Header.Caption
                        Select Case header
                            Case "Registry hive"
                                Me.StatusBar1.Text = "Registry hive not set"
                            Case "Sub key name"
                                Me.StatusBar1.Text = "Sub key name not set"
                            Case "Sub key value"
                                Me.StatusBar1.Text = "Sub key value not set"
                            ' Reached by the hidden RowID column, whose caption is "RowID".
                            Case Else
                                Me.StatusBar1.Text = "!!"
                        End Select
                        Exit Function
                    End If
                Next
            Next
            Me.StatusBar1.Text = "Add another registry key to collect or OK if complete"
            AllFieldsHaveValues = True
        Catch ex As Exception
            Utils.LogError(cMyClass & "AllFieldsHaveValues", ex)
        End Try
    End Function
    ''' <summary>
    ''' Both buttons are disabled first, so a failure leaves them disabled. Add needs only the
    ''' table. Delete also needs an active data row with a real index.
    ''' </summary>
    Private Sub UpdateAddDelete()
        Try
            Trace.WriteLine(cMyClass & "UpdateAddDelete")
            Me.btnAdd.Enabled = False
            Me.btnDelete.Enabled = False
            If Not m_dtRegKeys Is Nothing Then
                Me.btnAdd.Enabled = True
                ' Ensure activerow has been set before accessing index
                If Not Me.UltraGrid1.ActiveRow Is Nothing AndAlso Me.UltraGrid1.ActiveRow.Index >= 0 Then
                    Trace.WriteLine(cMyClass & "UpdateAddDelete Enable delete")
                    Me.btnDelete.Enabled = True
                End If
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "UpdateAddDelete", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fires after a hive is picked from the drop-down. Clearing the row selection keeps only the
    ''' active cell highlighted, and the hive choice is then revalidated.
    ''' </summary>
    Private Sub UltraGrid1_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles UltraGrid1.AfterCellListCloseUp

        Try
            Trace.WriteLine(cMyClass & "UltraGrid1_AfterCellListCloseUp")
            Me.UltraGrid1.Selected.Rows.Clear()
            Me.btnOK.Enabled = AllFieldsHaveValues()
        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraGrid1_AfterCellListCloseUp", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Row selections are cleared as soon as they are made, so users see cell focus rather than a
    ''' selected row. The buttons are refreshed because the active row may have changed.
    ''' </summary>
    Private Sub UltraGrid1_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles UltraGrid1.AfterSelectChange
        Try
            Trace.WriteLine(cMyClass & "UltraGrid1_AfterSelectChange")
            Me.UltraGrid1.Selected.Rows.Clear()
            UpdateAddDelete()
        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraGrid1_AfterSelectChange", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Revalidates on each edit of a cell, so OK tracks the text currently being typed.
    ''' </summary>
    Private Sub UltraGrid1_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles UltraGrid1.CellChange
        Try
            Trace.WriteLine(cMyClass & "UltraGrid1_CellChange")
            Me.btnOK.Enabled = AllFieldsHaveValues()
        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraGrid1_CellChange", ex)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so the form sees keys before the grid does. Tab steps through columns 0 to
    ''' 2, then to column 0 of the next row, and after the last row back to row 0. Example: with 3
    ''' rows, Tab from row 2, column 2 goes to row 0, column 0. Shift+Tab has a different KeyData
    ''' and is not handled here.
    ''' </summary>
    Private Sub frmRegistryKeys_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyData = Keys.Tab Then
                Trace.WriteLine(cMyClass & "frmRegistryKeys_KeyDown Tab ")
                Dim cel As UltraGridCell = Me.UltraGrid1.ActiveCell
                If Not cel Is Nothing Then
                    Dim iRow As Integer
                    Dim iCol As Integer
                    iRow = cel.Row.Index
                    iCol = cel.Column.Index
                    Trace.WriteLine(cMyClass & "frmRegistryKeys_KeyDown R = " & CStr(iRow) & " C " & CStr(iCol))
                    If iCol < cMaxColumnNum Then
                        iCol = iCol + 1
                    Else
                        iCol = 0
                        If iRow < Me.UltraGrid1.Rows.Count - 1 Then
                            iRow = iRow + 1
                        Else
                            iRow = 0
                        End If
                    End If
                    Me.UltraGrid1.ActiveCell = Me.UltraGrid1.Rows(iRow).Cells(iCol)
                    Me.UltraGrid1.PerformAction(UltraGridAction.EnterEditMode)
                    ' After wrapping to the first cell, focus leaves the grid and goes to the Add
                    ' button.
                    If iRow = 0 AndAlso iCol = 0 Then
                        btnAdd.Focus()
                    End If
                    ' Marks the key as handled so the form's Tab handling replaces the default
                    ' focus move.
                    e.Handled = True
                    Me.btnOK.Enabled = AllFieldsHaveValues()
                End If
            End If
            ' KeyCode ignores modifiers, so Shift+Delete or Ctrl+Delete also removes the whole
            ' active row, not just the text in a cell.
            If e.KeyCode = Keys.Delete Then
                If Not Me.UltraGrid1.ActiveRow Is Nothing Then
                    Me.UltraGrid1.ActiveRow.Delete()
                End If
                e.Handled = True
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "frmRegistryKeys_KeyDown", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Applies the pending changes in three passes: deletes, then updates, then inserts. Each pass
    ''' works on the copy that GetChanges returns for one row state, and that copy is Nothing when
    ''' no row has that state. Everything runs inside one Try, so the first failing statement stops
    ''' the rest and is only logged.
    ''' </summary>
    Private Sub UpdateChanges()
        Try
            Dim Sql As String

            ' Now get the rows marked as deleted

            Dim dtChanges As DataTable
            Dim drow As DataRow

            Dim iRowId As Integer
            dtChanges = m_dtRegKeys.GetChanges(DataRowState.Deleted)
            If Not dtChanges Is Nothing Then
                Trace.WriteLine(cMyClass & "UpdateChanges To Delete " _
                         & CStr(dtChanges.Rows.Count))
                For Each drow In dtChanges.Rows
                    ' A Deleted row has no Current version, so RowID must be read from Original.
                    ' Example: deleting a loaded row with RowID 7 issues "DELETE FROM
                    ' ctlRegKeysToCollect WHERE RowID = 7".
                    iRowId = CInt(drow.Item(3, DataRowVersion.Original))
                    If iRowId >= 0 Then
                        ' Delete row from DB
                        Sql = "DELETE FROM ctlRegKeysToCollect " _
                            & "WHERE RowID = " & CStr(iRowId)
                        db.ExecuteNonQuery(Sql)
                    End If
                Next
            End If

            dtChanges = m_dtRegKeys.GetChanges(DataRowState.Modified)
            If Not dtChanges Is Nothing Then
                Dim sRegHive As String = ""
                Dim sSubKeyName As String = ""
                Dim sSubKeyValue As String = ""
                Trace.WriteLine(cMyClass & "UpdateChanges To Modify " _
                         & CStr(dtChanges.Rows.Count))
                For Each drow In dtChanges.Rows
                    ' Current values are written back by RowID. Each single quote is doubled
                    ' inside the SQL literal, so App's becomes 'App''s'.
                    sRegHive = CStr(drow.Item(0))
                    sSubKeyName = CStr(drow.Item(1))
                    sSubKeyValue = CStr(drow.Item(2))
                    iRowId = CInt(drow.Item(3))
                    If iRowId >= 0 Then
                        ' Update row in DB
                        Sql = "UPDATE ctlRegKeysToCollect " _
                          & "SET RegistryHive = '" & sRegHive.Replace("'", "''") & "'" _
                          & ",SubKeyName = '" & sSubKeyName.Replace("'", "''") & "'" _
                          & ", SubKeyValue = '" & sSubKeyValue.Replace("'", "''") & "'" _
                          & " WHERE RowID = " & CStr(iRowId)
                        db.ExecuteNonQuery(Sql)
                    End If
                Next
            End If

            ' Added rows include rows that were added and then edited, since they stay Added.
            ' RowID is left out of the INSERT column list, so its value for the new row is not set
            ' by this code.
            dtChanges = m_dtRegKeys.GetChanges(DataRowState.Added)
            If Not dtChanges Is Nothing Then
                Dim sRegHive As String = ""
                Dim sSubKeyName As String = ""
                Dim sSubKeyValue As String = ""
                Trace.WriteLine(cMyClass & "UpdateChanges To Add " _
                         & CStr(dtChanges.Rows.Count))
                For Each drow In dtChanges.Rows
                    sRegHive = CStr(drow.Item(0))
                    sSubKeyName = CStr(drow.Item(1))
                    sSubKeyValue = CStr(drow.Item(2))
                    ' Add new row in DB
                    Sql = "INSERT INTO ctlRegKeysToCollect(" _
                        & "RegistryHive" _
                        & ", SubKeyName" _
                        & ", SubKeyValue" _
                        & ") VALUES ('" _
                        & sRegHive.Replace("'", "''") & "','" _
                        & sSubKeyName.Replace("'", "''") & "','" _
                        & sSubKeyValue.Replace("'", "''") & "')"

                    ' One INSERT is executed per added row.
                    db.ExecuteNonQuery(Sql)
                Next
            End If
        Catch ex As Exception
            Utils.LogError(cMyClass & "UpdateChanges", ex)
        End Try

    End Sub


End Class
