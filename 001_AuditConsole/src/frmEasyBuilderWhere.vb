Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree

Public Class frmEasyBuilderWhere
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Holds up to four WHERE conditions in a four-column DataTable shown in UltraGrid1; column 0
	''' is filled only through the table/field picker, column 1 from a fixed operator list, column 2
	''' by typing or a calendar, and hidden column 3 keeps the field's data type.
	''' </summary>
	Private Const cMyClass As String = "frmEasyBuilderWhere."
	Private Const cMaxWhereClauses As Integer = 4
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

	Private m_dtWhere As DataTable


	Private m_MainGridColor As Color = New Color
	Private m_AltGridColor As Color = New Color

	Private m_TreeNodes As UltraWinTree.TreeNodesCollection
	Public WriteOnly Property TreeNodes() As UltraWinTree.TreeNodesCollection
		Set(ByVal Value As UltraWinTree.TreeNodesCollection)
			m_TreeNodes = Value
		End Set
	End Property


	Public Property dtWhere() As DataTable
		Get
			Return m_dtWhere
		End Get
		Set(ByVal Value As DataTable)
			m_dtWhere = Value
		End Set
	End Property


	Protected Overridable Sub frmEasyBuilderWhere_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Static in an instance method is kept per form instance, so the grid layout and operator
		' list are built on the first load only; later loads just reactivate the first row.
		Static bFirstTime As Boolean = True


		Try
			Trace.WriteLine(cMyClass & "frmEasyBuilderWhere_Load")

			' Runs before the layout block because the Bands(0) column indexes only exist once the
			' DataTable is bound.
			SetupDataSource()

			If bFirstTime = True Then
				bFirstTime = False

				Dim oVL As ValueList = UltraGrid1.DisplayLayout.ValueLists.Add("VL1")
				oVL.ValueListItems.Add("=")
				oVL.ValueListItems.Add(">")
				oVL.ValueListItems.Add("<")
				oVL.ValueListItems.Add(">=")
				oVL.ValueListItems.Add("<=")
				oVL.ValueListItems.Add("<>")
				oVL.ValueListItems.Add("LIKE")
				oVL.ValueListItems.Add("NOT LIKE")

				UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
				UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor

				UltraGrid1.DisplayLayout.Bands(0).Columns(1).Style = ColumnStyle.DropDownList
				UltraGrid1.DisplayLayout.Bands(0).Columns(1).ValueList = oVL

				UltraGrid1.DisplayLayout.Override.RowSelectors = DefaultableBoolean.True
				UltraGrid1.DisplayLayout.Override.TipStyleScroll = TipStyle.Hide

				UltraGrid1.DisplayLayout.Appearances.Add("Format1")
				UltraGrid1.DisplayLayout.Bands(0).Columns(0).Layout.Override.CellAppearance = UltraGrid1.DisplayLayout.Appearances("Format1")
				UltraGrid1.DisplayLayout.Bands(0).Columns(0).Width = 260
				UltraGrid1.DisplayLayout.Bands(0).Columns(1).Width = 100
				UltraGrid1.DisplayLayout.Bands(0).Columns(2).Width = 120

				UltraGrid1.DisplayLayout.Bands(0).Columns(3).Width = 50
				' Column 3 stays hidden: it is written by the picker and read for key filtering
				' and calendar styling, never edited by the user.
				UltraGrid1.DisplayLayout.Bands(0).Columns(3).Hidden = True

				UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.TextHAlign = HAlign.Center
				UltraGrid1.DisplayLayout.Bands(0).Columns(1).CellAppearance.TextHAlign = HAlign.Center
				UltraGrid1.DisplayLayout.Bands(0).Columns(2).CellAppearance.TextHAlign = HAlign.Center

				' With a single selectable row or cell, and selections cleared in
				' AfterSelectChange, Delete always acts on the active row rather than on a
				' selection.
				UltraGrid1.DisplayLayout.Override.MaxSelectedCells = 1
				UltraGrid1.DisplayLayout.Override.MaxSelectedRows = 1

				UltraGrid1.DisplayLayout.Override.AllowColMoving = AllowColMoving.NotAllowed
				UltraGrid1.DisplayLayout.Override.AllowColSwapping = AllowColSwapping.NotAllowed

				UltraGrid1.DisplayLayout.Bands(0).Columns(0).Header.Enabled = False
				UltraGrid1.DisplayLayout.Bands(0).Columns(1).Header.Enabled = False
				UltraGrid1.DisplayLayout.Bands(0).Columns(2).Header.Enabled = False


			Else
				If m_dtWhere.Rows.Count > 0 Then
					UltraGrid1.Rows(0).Activate()
				End If
			End If


		Catch ex As Exception
			Dim sMsg As String = cMyClass & "frmEasyBuilderWhere_Load"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub frmEasyBuilderWhere_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.VisibleChanged
		Try
			Trace.WriteLine(cMyClass & "frmEasyBuilderWhere_Activated")

			' Activated also fires when the picker dialog closes, so the buttons and status text
			' catch up with what it wrote.
			UpdateAddDelete()

			btnOK.Enabled = AllFieldsHaveValues()

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "frmEasyBuilderWhere_Activated"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub SetupDataSource()

		Try

			' A caller may supply a table through dtWhere before showing the form; a new empty
			' four-column table is made only when none was given.
			If m_dtWhere Is Nothing Then

				m_dtWhere = New DataTable("Where")

				m_dtWhere.Columns.Add("Table / Field", Type.GetType("System.String"))
				m_dtWhere.Columns.Add("Operator", Type.GetType("System.String"))
				m_dtWhere.Columns.Add("Value", Type.GetType("System.String"))
				m_dtWhere.Columns.Add("Type", Type.GetType("System.String"))

			End If

			UltraGrid1.DataSource = m_dtWhere
			Dim i As Integer

			Dim iType As DBAccess.Data_Types
			' Cell styles live on grid rows, not in the DataTable, so rows from a supplied table
			' must get the calendar editor again from their stored type.
			For i = 0 To UltraGrid1.Rows.Count - 1
				iType = CType(UltraGrid1.Rows(i).Cells(3).Value, DBAccess.Data_Types)
				If iType = DBAccess.Data_Types.typeDateTime Then
					UltraGrid1.Rows(i).Cells(2).Style = ColumnStyle.DropDownCalendar
				Else
					UltraGrid1.Rows(i).Cells(2).Style = ColumnStyle.Edit
				End If
			Next

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "SetupDataSource"
			LogError(sMsg, ex, False)
		End Try
	End Sub


	Private Sub UpdateAddDelete()

		Try
			Trace.WriteLine(cMyClass & "UpdateAddDelete")

			btnAdd.Enabled = False
			btnDelete.Enabled = False

			If Not m_dtWhere Is Nothing Then

				' Add stays disabled once the table holds cMaxWhereClauses (4) rows; btnAdd_Click
				' checks the count again.
				If m_dtWhere.Rows.Count < cMaxWhereClauses Then
					Trace.WriteLine(cMyClass & "UpdateAddDelete Enable add")
					btnAdd.Enabled = True

				End If

				If Not UltraGrid1.ActiveRow Is Nothing Then
					If UltraGrid1.ActiveRow.Index >= 0 Then
						Trace.WriteLine(cMyClass & "UpdateAddDelete Enable delete")
						btnDelete.Enabled = True

					End If
				End If

			End If

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "UpdateAddDelete"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate
		Try
			Trace.WriteLine(cMyClass & "UltraGrid1_BeforeCellActivate")

			' Column 0 never enters edit mode; activating it opens the picker instead, and
			' e.Cancel below keeps it read-only.
			If e.Cell.Column.Index = 0 Then

				Dim frm As New frmSelectTableField

				frm.TreeNodes = m_TreeNodes

				If frm.ShowDialog() = DialogResult.OK Then
					Dim sColumn As String = frm.TableField
					Dim s() As String = sColumn.Split("."c)
					' The picker result must have exactly three dot-separated parts, e.g.
					' "Orders.Amount.T" gives cell 0 "Orders.Amount" and hidden cell 3 "T"; any
					' other shape leaves the row unchanged.
					If s.Length = 3 Then


						e.Cell.Value = s(0) & "." & s(1)
						UltraGrid1.Rows(UltraGrid1.ActiveRow.Index).Cells(3).Value = s(2)
						' Changing field type switches the value cell between calendar and plain
						' text editing at once.
						If CType(s(2), DBAccess.Data_Types) = DBAccess.Data_Types.typeDateTime Then
							UltraGrid1.Rows(UltraGrid1.ActiveRow.Index).Cells(2).Style = ColumnStyle.DropDownCalendar
						Else
							UltraGrid1.Rows(UltraGrid1.ActiveRow.Index).Cells(2).Style = ColumnStyle.Edit
						End If

					Else
						Trace.WriteLine(cMyClass & "UltraGrid1_BeforeCellActivate Tag format error")

					End If
				End If

				frm.Dispose()

				e.Cancel = True
				' Commits the picked values to the DataTable so AllFieldsHaveValues sees them when
				' the form is next activated.
				UltraGrid1.ActiveRow.Update()
			End If

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "UltraGrid1_BeforeCellActivate"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub UltraGrid1_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles UltraGrid1.CellChange
		Try
			Trace.WriteLine(cMyClass & "UltraGrid1_CellChange")

			' Every keystroke in a text or drop-down cell is committed to the row so the OK button
			' and status text stay current; the calendar cell is committed when its list closes,
			' in AfterCellListCloseUp.
			If e.Cell.Column.Index <> 2 OrElse e.Cell.Style <> ColumnStyle.DropDownCalendar Then
				UltraGrid1.Selected.Rows.Clear()
				UltraGrid1.ActiveRow.Update()
			End If

			btnOK.Enabled = AllFieldsHaveValues()

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "UltraGrid1_CellChange"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
		Try
			Trace.WriteLine(cMyClass & "btnAdd_Click")

			If m_dtWhere.Rows.Count < cMaxWhereClauses Then
				Dim dr As DataRow = m_dtWhere.NewRow

				' Empty strings rather than DBNull, so the row reads as incomplete in
				' AllFieldsHaveValues through the length test.
				dr.Item(0) = ""
				dr.Item(1) = ""
				dr.Item(2) = ""
				dr.Item(3) = ""

				m_dtWhere.Rows.Add(dr)

				' Activating the new row's first cell goes through BeforeCellActivate, so the
				' picker opens straight away for the new clause.
				UltraGrid1.Rows(m_dtWhere.Rows.Count - 1).Cells(0).Activated = True
			End If

			UpdateAddDelete()

			btnOK.Enabled = AllFieldsHaveValues()


		Catch ex As Exception
			Dim sMsg As String = cMyClass & "btnAdd_Click"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
		Try
			Trace.WriteLine(cMyClass & "btnDelete_Click")

			Dim iActive As Integer = UltraGrid1.ActiveRow.Index

			If iActive >= 0 Then
				m_dtWhere.Rows(iActive).Delete()
				' AcceptChanges drops the row from Rows; a row that came from a supplied table
				' would otherwise stay there marked Deleted, keeping Rows.Count and row indexes
				' out of step with the grid.
				m_dtWhere.AcceptChanges()

			End If

			Application.DoEvents()

			UpdateAddDelete()

			btnOK.Enabled = AllFieldsHaveValues()

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "btnDelete_Click"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Trace.WriteLine(cMyClass & "btnCancel_Click")

		DialogResult = DialogResult.Cancel

		' The form is hidden, not disposed, so the caller can still read dtWhere after ShowDialog
		' returns.
		Me.Hide()
	End Sub

	Protected Overridable Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Trace.WriteLine(cMyClass & "btnOK_Click")

		If AllFieldsHaveValues() Then
			DialogResult = DialogResult.OK
			Me.Hide()
		End If

	End Sub

	''' <summary>
	''' Returns True for an empty table, so OK is allowed with no clauses; otherwise rows are
	''' scanned in order and columns left to right, and the first empty cell ends the scan with
	''' False and its message.
	''' </summary>
	Protected Overridable Function AllFieldsHaveValues() As Boolean
		Dim bGood As Boolean

		Try

			bGood = False

			If Not m_dtWhere Is Nothing Then
				If m_dtWhere.Rows.Count = 0 Then
					Trace.WriteLine(cMyClass & "AllFieldsHaveValues No rows")

					StatusBar1.Text = "Add where clause"

					bGood = True
					Return bGood
				End If
			End If


			Dim dr As DataRow
			Dim j As Integer
			Dim n As Integer = 0
			For Each dr In m_dtWhere.Rows
				For j = 0 To m_dtWhere.Columns.Count - 1
					' Column 3 is checked too; an empty type returns False without changing the
					' status text, since the Select Case has no branch for it.
					If dr.IsNull(j) OrElse CStr(dr.Item(j)).Length = 0 Then
						Trace.WriteLine(cMyClass & "AllFieldsHaveValues Row " & n & " Col " & j & " is not set")
						' For example, a row with table/field and operator set but no value stops
						' at j = 2 and shows "Value not set"; later rows are not looked at.
						Select Case j
							Case 0
								StatusBar1.Text = "Table / Field not set"
							Case 1
								StatusBar1.Text = "Operator not set"
							Case 2
								StatusBar1.Text = "Value not set"
						End Select

						Return bGood
					End If
				Next
				n = n + 1
			Next

			' At four complete rows the status no longer suggests adding, matching the disabled
			' Add button.
			If m_dtWhere.Rows.Count >= cMaxWhereClauses Then
				StatusBar1.Text = "OK if complete"
			Else
				StatusBar1.Text = "Add another Where clause or OK if complete"
			End If

			bGood = True

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "AllFieldsHaveValues"
			LogError(sMsg, ex, False)
		End Try

		Return bGood
	End Function


	Private Sub UltraGrid1_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles UltraGrid1.AfterSelectChange
		Try
			Trace.WriteLine(cMyClass & "UltraGrid1_AfterSelectChange")

			' Row selection is always emptied; only the active row matters to the buttons.
			UltraGrid1.Selected.Rows.Clear()
			UpdateAddDelete()

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "UltraGrid1_AfterSelectChange"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub frmEasyBuilderWhere_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

		' KeyPreview is set, so F1 reaches this handler from any control in the dialog.
		If e.KeyCode = Keys.F1 Then
			Try
				Help.ShowHelp(Me, UserSettings.HelpFileName)
			Catch ex As Exception
				Dim sMsg As String = cMyClass & "frmEasyBuilderWhere_KeyDown"
				LogError(sMsg, ex, False)
			End Try
		End If

	End Sub

	Private Sub UltraGrid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UltraGrid1.KeyPress
		Try

			' If active cell is numeric, trap numeric keys and set .handle = true

			If UltraGrid1.ActiveRow Is Nothing Then Exit Sub

			Dim iActive As Integer = UltraGrid1.ActiveRow.Index

			' Filtering depends on the active row's stored type; rows of date or string type
			' accept every key.
			Select Case CType(UltraGrid1.Rows(iActive).Cells(3).Value, DBAccess.Data_Types)
				' For Int16 and Int32 only digits and control keys pass; every other character is
				' marked handled and never reaches the cell.
				Case DBAccess.Data_Types.typeInt16, DBAccess.Data_Types.typeInt32
					If Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
						e.Handled = False
					Else
						e.Handled = True
					End If

				Case DBAccess.Data_Types.typeDecimal
					' Decimal input lets through digits, punctuation and control keys, so "-12.5"
					' can be typed: '-' and '.' both count as punctuation.
					If Char.IsPunctuation(e.KeyChar) Or Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
						e.Handled = False
					Else
						e.Handled = True
					End If

				Case DBAccess.Data_Types.typeDateTime

				Case DBAccess.Data_Types.typeString

			End Select

		Catch ex As Exception
			Dim sMsg As String = cMyClass & "UltraGrid1_KeyPress"
			LogError(sMsg, ex, False)
		End Try
	End Sub

	Private Sub UltraGrid1_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles UltraGrid1.AfterCellListCloseUp
		Try
			Trace.WriteLine(cMyClass & "UltraGrid1_AfterCellListCloseUp")

			' Runs after an operator or calendar list closes; committing here is what records
			' those choices, since CellChange skips the calendar cell.
			UltraGrid1.Selected.Rows.Clear()

			UltraGrid1.ActiveRow.Update()

			btnOK.Enabled = AllFieldsHaveValues()


		Catch ex As Exception
			Dim sMsg As String = cMyClass & "UltraGrid1_AfterCellListCloseUp"
			LogError(sMsg, ex, False)
		End Try
	End Sub

End Class
