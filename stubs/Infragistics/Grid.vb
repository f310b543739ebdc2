' Stand-in for the Infragistics UltraWinGrid control (Infragistics.Win.UltraWinGrid): UltraGrid and the
' object model the console uses (layout, override, bands, columns, rows, cells, selection, printing),
' built on DataGridView. The grid binds a DataTable, a DataView or a DataSet: band 0 is the first
' table, and every DataRelation below it is a child band. Band 0 is shown in one DataGridView; when
' child bands exist, each parent row's child rows follow as a captioned section (one DataGridView per
' section). Selection, activation, appearance and editing events are kept in this model and drawn
' onto the DataGridViews. Print/PrintPreview print the bands through a PrintDocument with the page
' header and footer of LogicalPageLayoutInfo.
Option Strict On
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace Global.Infragistics.Win.UltraWinGrid

    Public Class UltraGrid
        Inherits System.Windows.Forms.UserControl
        Implements System.ComponentModel.ISupportInitialize

        Public Event AfterSelectChange As EventHandler(Of AfterSelectChangeEventArgs)
        Public Event BeforeSelectChange As EventHandler(Of BeforeSelectChangeEventArgs)
        Public Event BeforeCellActivate As EventHandler(Of CancelableCellEventArgs)
        Public Event AfterCellListCloseUp As EventHandler(Of CellEventArgs)
        Public Event CellChange As EventHandler(Of CellEventArgs)
        Public Event AfterCellUpdate As EventHandler(Of CellEventArgs)
        Public Event AfterRowInsert As EventHandler(Of RowEventArgs)
        Public Event AfterRowUpdate As EventHandler(Of RowEventArgs)
        Public Event AfterRowsDeleted As EventHandler
        Public Event AfterSortChange As EventHandler(Of BandEventArgs)
        Public Event BeforePrint As EventHandler(Of CancelablePrintEventArgs)
        Public Event BeforeRowActivate As EventHandler(Of RowEventArgs)
        Public Event BeforeRowUpdate As EventHandler(Of CancelableRowEventArgs)
        Public Event BeforeRowsDeleted As EventHandler(Of BeforeRowsDeletedEventArgs)
        Public Event InitializeLogicalPrintPage As EventHandler(Of CancelableLogicalPrintPageEventArgs)
        Public Event InitializePrint As EventHandler(Of CancelablePrintEventArgs)
        Public Event InitializePrintPreview As EventHandler(Of CancelablePrintPreviewEventArgs)
        Public Event [Error] As EventHandler(Of ErrorEventArgs)
        Public Event InitializeLayout As EventHandler(Of InitializeLayoutEventArgs)

        Private ReadOnly m_layout As UltraGridLayout
        Private ReadOnly m_layouts As New LayoutsCollection()
        Private ReadOnly m_selected As Selected
        Private ReadOnly m_views As New List(Of GridView)()
        Private ReadOnly m_dirty As New List(Of UltraGridRow)()
        Private ReadOnly m_inserted As New List(Of UltraGridRow)()
        Private ReadOnly m_textLabel As New Label()
        Friend ReadOnly SelectedList As New List(Of UltraGridRow)()
        Private m_dataSource As Object
        Private m_rows As RowsCollection
        Private m_ownView As Boolean
        Private m_activeRow As UltraGridRow
        Private m_activeCell As UltraGridCell
        Private m_anchor As UltraGridRow
        Private m_updating As Integer
        Private m_arranging As Boolean
        Friend InSync As Boolean

        Public Sub New()
            m_layout = New UltraGridLayout(Me)
            m_selected = New Selected(Me)
            m_textLabel.Visible = False
            m_textLabel.TextAlign = ContentAlignment.MiddleLeft
            m_textLabel.BackColor = SystemColors.ActiveCaption
            m_textLabel.ForeColor = SystemColors.ActiveCaptionText
            Controls.Add(m_textLabel)
            BackColor = SystemColors.AppWorkspace
            Bind(Nothing)
        End Sub

        Public Property [ActiveCell] As UltraGridCell
            Get
                Return m_activeCell
            End Get
            Set(ByVal value As UltraGridCell)
                If value Is Nothing Then
                    m_activeCell = Nothing
                ElseIf ActivateCell(value) Then
                    PushCurrentCell()
                End If
            End Set
        End Property

        Public Property [ActiveRow] As UltraGridRow
            Get
                Return m_activeRow
            End Get
            Set(ByVal value As UltraGridRow)
                If value Is Nothing Then
                    m_activeRow = Nothing
                    m_activeCell = Nothing
                Else
                    ActivateRow(value)
                    PushCurrentCell()
                End If
            End Set
        End Property

        Public Property [DataSource] As Object
            Get
                Return m_dataSource
            End Get
            Set(ByVal value As Object)
                Bind(value)
            End Set
        End Property

        Public ReadOnly Property [DisplayLayout] As UltraGridLayout
            Get
                Return m_layout
            End Get
        End Property

        Public ReadOnly Property [Layouts] As LayoutsCollection
            Get
                Return m_layouts
            End Get
        End Property

        Public ReadOnly Property [Rows] As RowsCollection
            Get
                Return m_rows
            End Get
        End Property

        Public ReadOnly Property [Selected] As Selected
            Get
                Return m_selected
            End Get
        End Property

        Public Sub [BeginUpdate]()
            m_updating += 1
        End Sub

        Public Sub [EndUpdate]()
            If m_updating > 0 Then m_updating -= 1
            SyncView()
        End Sub

        ' Begins editing the active cell; list and calendar cells open their drop-down.
        Public Function [PerformAction](ByVal action As UltraGridAction) As Boolean
            ' The action argument is never read in this stub, so EnterEditMode also opens the list
            ' or calendar of a drop-down cell. In Infragistics only EnterEditModeAndDropdown drops
            ' the list down; EnterEditMode just puts the cell in edit mode.
            Dim cell As UltraGridCell = m_activeCell
            If cell Is Nothing Then Return False
            Dim v As GridView = ViewOf(cell.Row)
            If v Is Nothing Then Return False
            PushCurrentCell()
            Try
                v.Focus()
                Dim st As ColumnStyle = cell.Style
                If st = ColumnStyle.DropDownList OrElse st = ColumnStyle.DropDownCalendar Then
                    v.ShowDropDown(cell)
                    Return True
                End If
                Return v.BeginEdit(True)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub [Print]()
            Dim pd As New PrintDocument()
            Dim info As New LogicalPageLayoutInfo()
            Dim e As New CancelablePrintEventArgs(info, pd)
            RaiseEvent InitializePrint(Me, e)
            If e.Cancel Then Return
            Dim job As New GridPrintJob(Me, info, pd)
            pd.Print()
        End Sub

        Public Sub [PrintPreview]()
            Dim pd As New PrintDocument()
            Dim info As New LogicalPageLayoutInfo()
            Dim e As New CancelablePrintPreviewEventArgs(info, pd)
            RaiseEvent InitializePrintPreview(Me, e)
            If e.Cancel Then Return
            Dim job As New GridPrintJob(Me, info, pd)
            Using dlg As New PrintPreviewDialog()
                dlg.Document = pd
                dlg.Width = 800
                dlg.Height = 600
                dlg.ShowDialog(FindForm())
            End Using
        End Sub

        ' Commits the cell being edited and every changed row.
        Public Sub [UpdateData]()
            For Each v As GridView In m_views
                Try
                    If v.IsCurrentCellInEditMode Then v.EndEdit()
                Catch ex As Exception
                End Try
            Next
            For Each r As UltraGridRow In m_dirty.ToArray()
                CommitRow(r)
            Next
        End Sub

        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
            m_updating += 1
        End Sub

        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
            If m_updating > 0 Then m_updating -= 1
            SyncView()
        End Sub

        ' ---- binding ----

        Friend ReadOnly Property OwnView As Boolean
            Get
                Return m_ownView
            End Get
        End Property

        Private Sub Bind(ByVal source As Object)
            m_dataSource = source
            Dim table As DataTable = Nothing
            Dim view As DataView = Nothing
            m_ownView = True
            If TypeOf source Is DataView Then
                view = DirectCast(source, DataView)
                table = view.Table
                m_ownView = False
            ElseIf TypeOf source Is DataTable Then
                table = DirectCast(source, DataTable)
            ElseIf TypeOf source Is DataSet AndAlso DirectCast(source, DataSet).Tables.Count > 0 Then
                table = DirectCast(source, DataSet).Tables(0)
            End If
            If view Is Nothing AndAlso table IsNot Nothing Then view = New DataView(table)
            m_layout.Bands.Build(table)
            m_rows = New RowsCollection(Me, m_layout.Bands(0), view, Nothing)
            SelectedList.Clear()
            m_dirty.Clear()
            m_inserted.Clear()
            m_activeRow = Nothing
            m_activeCell = Nothing
            m_anchor = Nothing
            BuildViews()
            RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs(m_layout))
            SyncView()
        End Sub

        ' One view for band 0, then one section per child band of each row (all bands expanded).
        Private Sub BuildViews()
            SuspendLayout()
            For Each v As GridView In m_views
                Controls.Remove(v)
                If v.Caption IsNot Nothing Then
                    Controls.Remove(v.Caption)
                    v.Caption.Dispose()
                End If
                v.Dispose()
            Next
            m_views.Clear()
            Dim main As GridView = AddView(m_layout.Bands(0), m_rows, 0)
            m_sectionRows = m_rows.Count
            If m_layout.Bands.Count > 1 AndAlso m_rows.View IsNot Nothing Then
                AddChildViews(m_rows, 1)
                AddHandler main.RowsAdded, AddressOf MainRowsChanged
                AddHandler main.RowsRemoved, AddressOf MainRowsChanged
            End If
            ResumeLayout(False)
            ArrangeViews()
        End Sub

        Private Sub AddChildViews(ByVal rows As RowsCollection, ByVal level As Integer)
            If level > 8 Then Return
            For i As Integer = 0 To rows.Count - 1
                For Each cb As UltraGridChildBand In rows(i).ChildBands
                    AddView(cb.Band, cb.Rows, level)
                    AddChildViews(cb.Rows, level + 1)
                Next
            Next
        End Sub

        Private Function AddView(ByVal band As UltraGridBand, ByVal rows As RowsCollection, ByVal level As Integer) As GridView
            Dim v As New GridView(Me, band, rows, level)
            v.Caption = New Label()
            v.Caption.BackColor = SystemColors.ControlDark
            v.Caption.ForeColor = SystemColors.ControlLightLight
            v.Caption.TextAlign = ContentAlignment.MiddleLeft
            v.Caption.Font = New Font(Font, FontStyle.Bold)
            v.Caption.Visible = False
            Controls.Add(v.Caption)
            Controls.Add(v)
            m_views.Add(v)
            Return v
        End Function

        Private m_rebuildPending As Boolean
        Private m_sectionRows As Integer
        ' Band 0 gained or lost rows: rebuild the child sections once the change is done.
        Private Sub MainRowsChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_rebuildPending OrElse Not IsHandleCreated OrElse m_rows.Count = m_sectionRows Then Return
            m_rebuildPending = True
            BeginInvoke(New MethodInvoker(AddressOf RebuildSections))
        End Sub

        Private Sub RebuildSections()
            m_rebuildPending = False
            BuildViews()
            SyncView()
        End Sub

        Friend Sub RefreshSections()
            If m_layout.Bands.Count > 1 Then RebuildSections()
        End Sub

        ' Pushes the model's settings (columns, captions, overrides) into the views.
        Friend Sub SyncView()
            If m_updating > 0 Then Return
            For Each v As GridView In m_views
                v.ApplySettings()
            Next
            ArrangeViews()
        End Sub

        Friend Sub InvalidateViews()
            For Each v As GridView In m_views
                v.Invalidate()
            Next
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            ArrangeViews()
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            ArrangeViews()
        End Sub

        ' Lays out the grid's caption, the band captions and the views. Band 0 alone fills the
        ' control; with child sections every view gets the height of its rows and the control scrolls.
        Private Sub ArrangeViews()
            If m_arranging OrElse m_views.Count = 0 Then Return
            m_arranging = True
            Try
                Dim w As Integer = ClientSize.Width
                Dim y As Integer = 0
                Dim capH As Integer = Font.Height + 6
                m_textLabel.Text = Text
                m_textLabel.Visible = Text.Length > 0
                If m_textLabel.Visible Then
                    m_textLabel.SetBounds(0, 0, w, capH)
                    y = capH
                End If
                If m_views.Count = 1 Then
                    AutoScroll = False
                    Dim v As GridView = m_views(0)
                    v.Caption.Visible = v.Band.HeaderVisible
                    If v.Caption.Visible Then
                        v.Caption.Text = v.Band.Header.Caption
                        v.Caption.SetBounds(0, y, w, capH)
                        y += capH
                    End If
                    v.SetBounds(0, y, w, Math.Max(0, ClientSize.Height - y))
                Else
                    AutoScroll = True
                    Dim oy As Integer = AutoScrollPosition.Y
                    For Each v As GridView In m_views
                        Dim x As Integer = v.Level * 16
                        v.Caption.Visible = v.Band.HeaderVisible
                        If v.Caption.Visible Then
                            v.Caption.Text = v.Band.Header.Caption
                            v.Caption.SetBounds(x, y + oy, Math.Max(10, w - x), capH)
                            y += capH
                        End If
                        Dim h As Integer = v.FitHeight(w - x)
                        v.SetBounds(x, y + oy, Math.Max(10, w - x), h)
                        y += h + 4
                    Next
                    AutoScrollMinSize = New Size(0, y)
                End If
            Finally
                m_arranging = False
            End Try
        End Sub

        ' ---- rows, cells, activation and selection ----

        Friend Function ViewOf(ByVal row As UltraGridRow) As GridView
            If row Is Nothing Then Return Nothing
            For Each v As GridView In m_views
                If v.Rows_.View Is row.View Then Return v
            Next
            Return Nothing
        End Function

        Friend Function ViewAt(ByVal pt As Point) As GridView
            For Each v As GridView In m_views
                If v.Visible AndAlso v.Bounds.Contains(pt) Then Return v
            Next
            Return Nothing
        End Function

        ' Raises BeforeCellActivate (and BeforeRowActivate); False when a handler cancels.
        Friend Function ActivateCell(ByVal cell As UltraGridCell) As Boolean
            If cell Is m_activeCell Then Return True
            ' The cell's row is active before its cell, as a click on another row's cell does.
            ActivateRow(cell.Row)
            Dim e As New CancelableCellEventArgs(cell)
            RaiseEvent BeforeCellActivate(Me, e)
            If e.Cancel Then Return False
            m_activeCell = cell
            Return True
        End Function

        Friend Sub ActivateRow(ByVal row As UltraGridRow)
            If row Is m_activeRow Then Return
            Dim old As UltraGridRow = m_activeRow
            If old IsNot Nothing AndAlso m_dirty.Contains(old) Then CommitRow(old)
            RaiseEvent BeforeRowActivate(Me, New RowEventArgs(row))
            m_activeRow = row
            If m_activeCell IsNot Nothing AndAlso m_activeCell.Row IsNot row Then m_activeCell = Nothing
        End Sub

        ' Moves the view's current cell to the active cell (or row) without raising events.
        Friend Sub PushCurrentCell()
            Dim row As UltraGridRow = m_activeRow
            Dim v As GridView = ViewOf(row)
            If v Is Nothing Then Return
            Dim r As Integer = row.Index
            If r < 0 OrElse r >= v.RowCount Then Return
            Dim c As Integer = -1
            If m_activeCell IsNot Nothing Then c = m_activeCell.Column.Index
            If c < 0 OrElse c >= v.ColumnCount OrElse Not v.Columns(c).Visible Then
                c = -1
                For i As Integer = 0 To v.ColumnCount - 1
                    If v.Columns(i).Visible Then c = i : Exit For
                Next
            End If
            If c < 0 Then Return
            InSync = True
            Try
                v.CurrentCell = v.Rows(r).Cells(c)
            Catch ex As Exception
            Finally
                InSync = False
            End Try
        End Sub

        ' A left click on a row: activation first, then the selection. False = activation cancelled.
        Friend Function UserClick(ByVal v As GridView, ByVal rowIndex As Integer, ByVal colIndex As Integer) As Boolean
            Dim row As UltraGridRow = v.RowAt(rowIndex)
            If row Is Nothing Then Return True
            If colIndex >= 0 AndAlso colIndex < row.Band.Columns.Count Then
                If Not ActivateCell(row.Cells(colIndex)) Then
                    ' A click on a cell whose activation is cancelled still activates its row.
                    ActivateRow(row)
                    PushCurrentCell()
                    Return False
                End If
            Else
                ActivateRow(row)
            End If
            ClickSelect(row, Control.ModifierKeys)
            Return True
        End Function

        ' The user moved the current cell with the keyboard.
        Friend Sub KeyboardMove(ByVal v As GridView, ByVal rowIndex As Integer, ByVal colIndex As Integer)
            Dim row As UltraGridRow = v.RowAt(rowIndex)
            If row Is Nothing Then Return
            If colIndex >= 0 AndAlso colIndex < row.Band.Columns.Count Then
                If Not ActivateCell(row.Cells(colIndex)) Then Return
            Else
                ActivateRow(row)
            End If
            ClickSelect(row, Keys.None)
        End Sub

        Private Sub ClickSelect(ByVal row As UltraGridRow, ByVal mods As Keys)
            Dim onlyOne As Boolean = MaxSelectedRows(row.Band) = 1
            Dim lst As New List(Of UltraGridRow)(SelectedList)
            If (mods And Keys.Control) = Keys.Control AndAlso Not onlyOne Then
                If lst.Contains(row) Then lst.Remove(row) Else lst.Add(row)
                m_anchor = row
            ElseIf (mods And Keys.Shift) = Keys.Shift AndAlso Not onlyOne AndAlso m_anchor IsNot Nothing AndAlso m_anchor.View Is row.View Then
                Dim a As Integer = m_anchor.Index
                Dim b As Integer = row.Index
                lst.Clear()
                For i As Integer = Math.Min(a, b) To Math.Max(a, b)
                    If i >= 0 Then lst.Add(row.Band.RowFor(row.View(i).Row, row.View, row.ParentRow))
                Next
            Else
                lst.Clear()
                lst.Add(row)
                m_anchor = row
            End If
            SetSelection(lst)
        End Sub

        Friend Function MaxSelectedRows(ByVal band As UltraGridBand) As Integer
            Return UltraGridOverride.Pick(band.Override.MaxSelectedRowsValue, m_layout.Override.MaxSelectedRowsValue, 0)
        End Function

        ' Replaces the selection, raising BeforeSelectChange (cancelable) and AfterSelectChange.
        Friend Function SetSelection(ByVal lst As List(Of UltraGridRow)) As Boolean
            PurgeSelection()
            If lst.Count = SelectedList.Count Then
                Dim same As Boolean = True
                For i As Integer = 0 To lst.Count - 1
                    If lst(i) IsNot SelectedList(i) Then same = False : Exit For
                Next
                If same Then Return True
            End If
            Dim be As New BeforeSelectChangeEventArgs()
            RaiseEvent BeforeSelectChange(Me, be)
            If be.Cancel Then Return False
            SelectedList.Clear()
            SelectedList.AddRange(lst)
            InvalidateViews()
            RaiseEvent AfterSelectChange(Me, New AfterSelectChangeEventArgs())
            Return True
        End Function

        Friend Sub SetRowSelected(ByVal row As UltraGridRow, ByVal value As Boolean)
            Dim lst As New List(Of UltraGridRow)(SelectedList)
            If value Then
                ' MaxSelectedRows limits the user's selection only: code adds the row to the others.
                If lst.Contains(row) Then Return
                lst.Add(row)
            Else
                If Not lst.Remove(row) Then Return
            End If
            SetSelection(lst)
        End Sub

        ' Drops selected rows whose data row was deleted.
        Friend Sub PurgeSelection()
            SelectedList.RemoveAll(Function(r) r.DataRow.RowState = DataRowState.Deleted OrElse r.Index < 0)
        End Sub

        ' ---- editing ----

        Friend Sub MarkDirty(ByVal row As UltraGridRow)
            If Not m_dirty.Contains(row) Then m_dirty.Add(row)
        End Sub

        Friend Function IsDirty(ByVal row As UltraGridRow) As Boolean
            Return m_dirty.Contains(row)
        End Function

        Friend Function BeforeCommit(ByVal row As UltraGridRow) As Boolean
            If Not m_dirty.Contains(row) Then Return True
            Dim ce As New CancelableRowEventArgs(row)
            RaiseEvent BeforeRowUpdate(Me, ce)
            Return Not ce.Cancel
        End Function

        Friend Sub AfterCommit(ByVal row As UltraGridRow)
            If Not m_dirty.Remove(row) Then Return
            Try
                If row.DataRow.HasVersion(DataRowVersion.Proposed) Then row.DataRow.EndEdit()
                ' A new row is still the view's pending row until its view item ends its edit.
                If row.DataRow.RowState = DataRowState.Detached AndAlso row.Index >= 0 Then row.View(row.Index).EndEdit()
            Catch ex As Exception
                RaiseError(ex.Message, ErrorType.Data, row, Nothing)
            End Try
            If m_inserted.Remove(row) Then
                RaiseEvent AfterRowInsert(Me, New RowEventArgs(row))
            Else
                RaiseEvent AfterRowUpdate(Me, New RowEventArgs(row))
            End If
        End Sub

        ' keepEditing: a cell being typed in stays in edit mode after the commit (Row.Update while the user types).
        Friend Function CommitRow(ByVal row As UltraGridRow, Optional ByVal keepEditing As Boolean = False) As Boolean
            Dim v As GridView = ViewOf(row)
            Dim editing As Boolean = False
            Try
                If v IsNot Nothing AndAlso v.IsCurrentCellInEditMode AndAlso v.CurrentCell IsNot Nothing AndAlso v.CurrentCell.RowIndex = row.Index Then editing = v.EndEdit() AndAlso keepEditing
            Catch ex As Exception
            End Try
            If Not BeforeCommit(row) Then Return False
            AfterCommit(row)
            If editing AndAlso v.BeginEdit(False) AndAlso TypeOf v.EditingControl Is TextBox Then DirectCast(v.EditingControl, TextBox).Select(v.EditingControl.Text.Length, 0)
            Return True
        End Function

        Friend Sub RaiseCellUpdated(ByVal cell As UltraGridCell)
            MarkDirty(cell.Row)
            RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
        End Sub

        Friend Sub RaiseCellChange(ByVal cell As UltraGridCell)
            RaiseEvent CellChange(Me, New CellEventArgs(cell))
        End Sub

        Friend Sub DropDownPicked(ByVal cell As UltraGridCell, ByVal value As Object)
            Try
                cell.Value = value
            Catch ex As Exception
                RaiseError(ex.Message, ErrorType.Data, cell.Row, cell)
                Return
            End Try
            RaiseEvent CellChange(Me, New CellEventArgs(cell))
            RaiseEvent AfterCellListCloseUp(Me, New CellEventArgs(cell))
        End Sub

        ' A row made by the add-row: its commit raises AfterRowInsert instead of AfterRowUpdate.
        Friend Sub MarkInserted(ByVal row As UltraGridRow)
            MarkDirty(row)
            m_inserted.Add(row)
        End Sub

        Friend Sub RaiseSortChange(ByVal band As UltraGridBand)
            RaiseEvent AfterSortChange(Me, New BandEventArgs(band))
        End Sub

        Friend Sub RaiseError(ByVal text As String, ByVal kind As ErrorType, ByVal row As UltraGridRow, ByVal cell As UltraGridCell)
            RaiseEvent [Error](Me, New ErrorEventArgs(text, kind, New DataErrorInfo(row, cell)))
        End Sub

        Friend Function RaiseBeforePrint(ByVal info As LogicalPageLayoutInfo, ByVal pd As PrintDocument) As Boolean
            Dim e As New CancelablePrintEventArgs(info, pd)
            RaiseEvent BeforePrint(Me, e)
            Return Not e.Cancel
        End Function

        Friend Sub RaiseLogicalPrintPage()
            ' In this stub the arguments carry no page layout, and their Cancel is never read, so
            ' a handler can neither change nor skip a page. Infragistics passes the page's
            ' LogicalPageLayoutInfo to this event so each page can be set up on its own.
            RaiseEvent InitializeLogicalPrintPage(Me, New CancelableLogicalPrintPageEventArgs())
        End Sub

        ' Deletes rows: BeforeRowsDeleted may cancel; the data rows end in the Deleted state.
        Friend Function DeleteRows(ByVal rows As List(Of UltraGridRow)) As Boolean
            If rows.Count = 0 Then Return False
            ' This stub shows no confirmation prompt, and the arguments name no rows. By default
            ' Infragistics asks the user before deleting, and it passes the rows about to go in
            ' BeforeRowsDeleted's arguments.
            Dim be As New BeforeRowsDeletedEventArgs()
            RaiseEvent BeforeRowsDeleted(Me, be)
            If be.Cancel Then Return False
            For Each v As GridView In m_views
                Try
                    If v.IsCurrentCellInEditMode Then v.CancelEdit()
                Catch ex As Exception
                End Try
            Next
            For Each r As UltraGridRow In rows
                m_dirty.Remove(r)
                SelectedList.Remove(r)
                If r Is m_activeRow Then m_activeCell = Nothing
                Try
                    If r.DataRow.HasVersion(DataRowVersion.Proposed) Then r.DataRow.CancelEdit()
                    If r.DataRow.RowState <> DataRowState.Deleted AndAlso r.DataRow.RowState <> DataRowState.Detached Then r.DataRow.Delete()
                Catch ex As Exception
                    RaiseError(ex.Message, ErrorType.Data, r, Nothing)
                End Try
            Next
            InvalidateViews()
            RaiseEvent AfterRowsDeleted(Me, EventArgs.Empty)
            Return True
        End Function

        Friend Sub DeleteSelectedRows()
            PurgeSelection()
            Dim lst As New List(Of UltraGridRow)(SelectedList)
            If lst.Count = 0 AndAlso m_activeRow IsNot Nothing AndAlso m_activeRow.Index >= 0 Then lst.Add(m_activeRow)
            DeleteRows(lst)
        End Sub

        ' ---- events raised on the grid itself from its views ----

        Friend Function ToGrid(ByVal v As Control, ByVal p As Point) As Point
            Return PointToClient(v.PointToScreen(p))
        End Function

        Friend Sub ForwardMouseDown(ByVal v As Control, ByVal e As MouseEventArgs)
            Dim p As Point = ToGrid(v, e.Location)
            OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta))
        End Sub

        Friend Sub ForwardMouseUp(ByVal v As Control, ByVal e As MouseEventArgs)
            Dim p As Point = ToGrid(v, e.Location)
            OnMouseUp(New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta))
        End Sub

        Friend Sub ForwardDoubleClick(ByVal e As EventArgs)
            OnDoubleClick(e)
        End Sub

        Friend Sub ForwardKeyPress(ByVal e As KeyPressEventArgs)
            OnKeyPress(e)
        End Sub

        Friend Sub ForwardKeyDown(ByVal e As KeyEventArgs)
            OnKeyDown(e)
        End Sub
    End Class

    ' The DataGridView that shows one band's rows (band 0, or one parent row's child band).
    Friend Class GridView
        Inherits DataGridView

        Friend ReadOnly Grid As UltraGrid
        Friend ReadOnly Band As UltraGridBand
        Friend ReadOnly Rows_ As RowsCollection
        Friend ReadOnly Level As Integer
        Friend Caption As Label
        Private m_skipUp As Boolean
        Private m_inMouse As Boolean
        Private m_editReady As Boolean
        Private m_inKeyPress As Boolean
        Private m_lastKey As KeyPressEventArgs
        Private m_lastChar As Char
        Private m_lastTick As Integer
        Private m_editOld As Object
        ' 1 while the add-row's first edit makes its data row, 2 while Mono makes it.
        Private m_adding As Integer
        Private ReadOnly m_hooked As New List(Of Control)()

        Friend Sub New(ByVal grid As UltraGrid, ByVal band As UltraGridBand, ByVal rows As RowsCollection, ByVal level As Integer)
            Me.Grid = grid
            Me.Band = band
            Me.Rows_ = rows
            Me.Level = level
            AutoGenerateColumns = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            AllowUserToOrderColumns = False
            SelectionMode = DataGridViewSelectionMode.CellSelect
            MultiSelect = False
            RowHeadersWidth = 24
            RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            BackgroundColor = SystemColors.Window
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            BuildColumns()
            If rows.View IsNot Nothing Then DataSource = rows.View
        End Sub

        Friend Sub BuildColumns()
            Columns.Clear()
            For Each c As UltraGridColumn In Band.Columns.List
                Columns.Add(MakeColumn(c))
            Next
        End Sub

        Private Shared Function MakeColumn(ByVal c As UltraGridColumn) As DataGridViewColumn
            Dim dc As DataGridViewColumn
            If c.Style = ColumnStyle.CheckBox Then
                dc = New DataGridViewCheckBoxColumn()
            Else
                dc = New DataGridViewTextBoxColumn()
            End If
            dc.DataPropertyName = c.Key
            dc.Name = c.Key
            dc.Tag = c
            dc.HeaderText = c.Header.Caption
            dc.Width = c.EffectiveWidth
            Return dc
        End Function

        Friend Function RowAt(ByVal index As Integer) As UltraGridRow
            If index < 0 OrElse index >= Rows_.Count Then Return Nothing
            Return Rows_(index)
        End Function

        ' Applies the band, column and override settings of the model.
        Friend Sub ApplySettings()
            Dim lo As UltraGridOverride = Grid.DisplayLayout.Override
            Dim bo As UltraGridOverride = Band.Override
            RowHeadersVisible = UltraGridOverride.Pick(bo.RowSelectorsValue, lo.RowSelectorsValue, DefaultableBoolean.Default) <> DefaultableBoolean.False
            Dim canEdit As Boolean = UltraGridOverride.Pick(bo.AllowUpdateValue, lo.AllowUpdateValue, DefaultableBoolean.Default) <> DefaultableBoolean.False
            [ReadOnly] = Not canEdit
            Dim addNew As AllowAddNew = UltraGridOverride.Pick(bo.AllowAddNewValue, lo.AllowAddNewValue, AllowAddNew.Default)
            ' FixedAddRowOnTop gives the same add-row as Yes here: it sits below the rows, where
            ' DataGridView keeps its new row. In Infragistics, FixedAddRowOnTop pins the add-row
            ' at the top of the band.
            Dim canAdd As Boolean = canEdit AndAlso Level = 0 AndAlso (addNew = AllowAddNew.Yes OrElse addNew = AllowAddNew.FixedAddRowOnTop)
            If Rows_.View IsNot Nothing Then canAdd = canAdd AndAlso Rows_.View.AllowNew
            If AllowUserToAddRows <> canAdd Then
                Try
                    AllowUserToAddRows = canAdd
                Catch ex As Exception
                End Try
            End If
            ColumnHeadersVisible = Band.ColHeadersVisible
            Dim hca As HeaderClickAction = UltraGridOverride.Pick(bo.HeaderClickActionValue, lo.HeaderClickActionValue, HeaderClickAction.Default)
            Dim sortable As Boolean = hca = HeaderClickAction.SortSingle OrElse hca = HeaderClickAction.SortMulti
            Dim back As Color = Grid.DisplayLayout.Appearance.BackColor
            BackgroundColor = If(back.IsEmpty, SystemColors.Window, back)
            Dim fill As Boolean = Grid.DisplayLayout.AutoFitStyle <> AutoFitStyle.None
            Dim lastVisible As Integer = -1
            For i As Integer = 0 To Math.Min(Columns.Count, Band.Columns.Count) - 1
                Dim c As UltraGridColumn = Band.Columns(i)
                Dim dc As DataGridViewColumn = Columns(i)
                If (c.Style = ColumnStyle.CheckBox) <> (TypeOf dc Is DataGridViewCheckBoxColumn) Then
                    Dim nc As DataGridViewColumn = MakeColumn(c)
                    Columns.RemoveAt(i)
                    Columns.Insert(i, nc)
                    dc = nc
                End If
                dc.Visible = Not c.Hidden
                dc.HeaderText = c.Header.Caption
                dc.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dc.Width = c.EffectiveWidth
                dc.SortMode = If(sortable AndAlso c.Header.Enabled, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                If Not c.Hidden Then lastVisible = i
            Next
            ' ResizeAllColumns and ExtendLastColumn both only stretch the last visible column to
            ' fill the width in this stub. In Infragistics, ResizeAllColumns shrinks or grows
            ' every column so they fit the grid's width together.
            If fill AndAlso lastVisible >= 0 Then Columns(lastVisible).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Invalidate()
        End Sub

        ' Height that shows every row without a vertical scroll bar (section layout).
        Friend Function FitHeight(ByVal width As Integer) As Integer
            Dim h As Integer = 2
            If ColumnHeadersVisible Then h += ColumnHeadersHeight
            h += RowTemplate.Height * (Rows_.Count + If(AllowUserToAddRows, 1, 0))
            Dim total As Integer = If(RowHeadersVisible, RowHeadersWidth, 0)
            For Each dc As DataGridViewColumn In Columns
                If dc.Visible Then total += dc.Width
            Next
            If total > width Then h += SystemInformation.HorizontalScrollBarHeight
            Return Math.Max(h, RowTemplate.Height + 2)
        End Function

        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            Dim row As UltraGridRow = RowAt(e.RowIndex)
            If row Is Nothing OrElse e.ColumnIndex < 0 OrElse e.ColumnIndex >= Band.Columns.Count Then Return
            Dim c As UltraGridColumn = Band.Columns(e.ColumnIndex)
            Dim cell As UltraGridCell = row.CellIfCreated(e.ColumnIndex)
            Dim lo As UltraGridOverride = Grid.DisplayLayout.Override
            Dim bo As UltraGridOverride = Band.Override
            Dim back As Color = Color.Empty
            Dim fore As Color = Color.Empty
            Dim own As Boolean = False
            If cell IsNot Nothing AndAlso cell.HasAppearance AndAlso Not cell.Appearance.BackColor.IsEmpty Then
                back = cell.Appearance.BackColor
                own = True
            ElseIf row.HasAppearance AndAlso Not row.Appearance.BackColor.IsEmpty Then
                back = row.Appearance.BackColor
            ElseIf c.HasCellAppearance AndAlso Not c.CellAppearance.BackColor.IsEmpty Then
                back = c.CellAppearance.BackColor
            Else
                back = UltraGridOverride.PickColor(bo.CellAppearanceOrNothing, lo.CellAppearanceOrNothing)
                If back.IsEmpty AndAlso e.RowIndex Mod 2 = 1 Then back = UltraGridOverride.PickColor(bo.RowAlternateAppearanceOrNothing, lo.RowAlternateAppearanceOrNothing)
                If back.IsEmpty Then back = UltraGridOverride.PickColor(bo.RowAppearanceOrNothing, lo.RowAppearanceOrNothing)
            End If
            If c.HasCellAppearance AndAlso Not c.CellAppearance.ForeColor.IsEmpty Then fore = c.CellAppearance.ForeColor
            If row.HasAppearance AndAlso Not row.Appearance.ForeColor.IsEmpty Then fore = row.Appearance.ForeColor
            If Not back.IsEmpty Then e.CellStyle.BackColor = back
            If Not fore.IsEmpty Then e.CellStyle.ForeColor = fore
            If row.Selected AndAlso Not own Then
                e.CellStyle.BackColor = SystemColors.Highlight
                e.CellStyle.ForeColor = SystemColors.HighlightText
            End If
            e.CellStyle.SelectionBackColor = e.CellStyle.BackColor
            e.CellStyle.SelectionForeColor = e.CellStyle.ForeColor
            If c.HasCellAppearance Then
                Select Case c.CellAppearance.TextHAlign
                    Case HAlign.Left : e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Case HAlign.Center : e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case HAlign.Right : e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
            End If
            If TypeOf Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                If Not TypeOf e.Value Is Boolean Then
                    e.Value = UltraGridCell.ToBool(e.Value)
                    e.FormattingApplied = True
                End If
            ElseIf c.ValueList IsNot Nothing AndAlso Not (e.Value Is Nothing OrElse e.Value Is DBNull.Value) Then
                e.Value = c.DisplayTextOf(e.Value)
                e.FormattingApplied = True
            End If
        End Sub

        ' Mono draws a check box cell ticked only for a True value, so a number (1, -1) showed blank:
        ' the box is drawn here from the value the cell holds, or is being edited to.
        Protected Overrides Sub OnCellPainting(ByVal e As DataGridViewCellPaintingEventArgs)
            MyBase.OnCellPainting(e)
            If e.Handled OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse Not TypeOf Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then Return
            Dim cb As DataGridViewCheckBoxCell = DirectCast(Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)
            Dim ticked As Boolean = UltraGridCell.ToBool(If(cb.IsInEditMode AndAlso cb.EditingCellValueChanged, cb.EditingCellFormattedValue, e.Value))
            e.Paint(e.ClipBounds, e.PaintParts And Not DataGridViewPaintParts.ContentForeground)
            Dim p As New Point(e.CellBounds.X + (e.CellBounds.Width - 13) \ 2, e.CellBounds.Y + (e.CellBounds.Height - 13) \ 2)
            CheckBoxRenderer.DrawCheckBox(e.Graphics, p, If(ticked, VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal))
            e.Handled = True
        End Sub

        Protected Overrides Sub OnCellParsing(ByVal e As DataGridViewCellParsingEventArgs)
            MyBase.OnCellParsing(e)
            If e.ColumnIndex < 0 OrElse e.ColumnIndex >= Band.Columns.Count Then Return
            Dim t As Type = Band.Columns(e.ColumnIndex).DataType
            If TypeOf Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn AndAlso t IsNot Nothing AndAlso t IsNot GetType(Boolean) Then
                Try
                    e.Value = Convert.ChangeType(If(UltraGridCell.ToBool(e.Value), 1, 0), t)
                    e.ParsingApplied = True
                Catch ex As Exception
                End Try
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Grid.ForwardMouseDown(Me, e)
            ' Only the left button selects, edits or sorts (Mono's grid would sort on any button).
            If e.Button <> MouseButtons.Left Then Return
            Dim ht As HitTestInfo = HitTest(e.X, e.Y)
            If ht.RowIndex >= 0 AndAlso ht.RowIndex < Rows_.Count AndAlso
               (ht.Type = DataGridViewHitTestType.Cell OrElse ht.Type = DataGridViewHitTestType.RowHeader) Then
                Dim col As Integer = If(ht.Type = DataGridViewHitTestType.Cell, ht.ColumnIndex, -1)
                If Not Grid.UserClick(Me, ht.RowIndex, col) Then
                    m_skipUp = True
                    Return
                End If
            End If
            m_inMouse = True
            Try
                MyBase.OnMouseDown(e)
            Finally
                m_inMouse = False
            End Try
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            Grid.ForwardMouseUp(Me, e)
            If m_skipUp OrElse e.Button <> MouseButtons.Left Then
                m_skipUp = False
                Return
            End If
            m_inMouse = True
            Try
                MyBase.OnMouseUp(e)
            Finally
                m_inMouse = False
            End Try
        End Sub

        ' Mono raises the click before MouseUp: a click whose activation was cancelled stops here too,
        ' or its check box would toggle after the program's handler did.
        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            If m_skipUp OrElse e.Button <> MouseButtons.Left Then Return
            m_inMouse = True
            Try
                MyBase.OnMouseClick(e)
            Finally
                m_inMouse = False
            End Try
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            Grid.ForwardDoubleClick(e)
        End Sub

        ' The key that starts editing can reach both the grid and its editor: report it once.
        Private Function SeenKey(ByVal e As KeyPressEventArgs) As Boolean
            Dim now As Integer = Environment.TickCount
            Dim seen As Boolean = e Is m_lastKey OrElse (e.KeyChar = m_lastChar AndAlso Math.Abs(now - m_lastTick) < 40)
            m_lastKey = e
            m_lastChar = e.KeyChar
            m_lastTick = now
            Return seen
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not SeenKey(e) Then Grid.ForwardKeyPress(e)
            If e.Handled Then Return
            ' The key that starts editing reaches the editor too: report it once.
            m_inKeyPress = True
            Try
                MyBase.OnKeyPress(e)
            Finally
                m_inKeyPress = False
            End Try
        End Sub

        ' Commits the new row; the current cell stays where the user left it (a commit moves it).
        Private Sub CommitAdded()
            Dim cell As Point = CurrentCellAddress
            Grid.UpdateData()
            If cell.Y >= 0 AndAlso cell.Y < RowCount AndAlso cell.X >= 0 AndAlso CurrentCellAddress <> cell Then CurrentCell = Rows(cell.Y).Cells(cell.X)
        End Sub

        ' Tab out of a cell of the new row: Mono ends the row's edit inside its own move to the next
        ' cell and loses its place; end the edit first, then move to the next cell of that row.
        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            If keyData <> Keys.Tab OrElse Not IsCurrentCellInEditMode OrElse CurrentCell.RowIndex <> NewRowIndex Then Return MyBase.ProcessDialogKey(keyData)
            Dim r As Integer = CurrentCell.RowIndex
            Dim c As Integer = CurrentCell.ColumnIndex + 1
            EndEdit()
            While c < ColumnCount AndAlso Not Columns(c).Visible
                c += 1
            End While
            If c < ColumnCount AndAlso r < Rows_.Count Then CurrentCell = Rows(r).Cells(c)
            Return True
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Grid.ForwardKeyDown(e)
            If e.Handled Then Return
            If e.KeyCode = Keys.Delete AndAlso Not IsCurrentCellInEditMode AndAlso Not [ReadOnly] Then
                Grid.DeleteSelectedRows()
                e.Handled = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            If Grid.InSync OrElse m_inMouse OrElse Not Focused OrElse CurrentCell Is Nothing Then Return
            Grid.KeyboardMove(Me, CurrentCell.RowIndex, CurrentCell.ColumnIndex)
        End Sub

        Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
            If e.RowIndex = NewRowIndex AndAlso e.RowIndex >= Rows_.Count AndAlso m_adding = 0 Then
                ' The first edit of the add-row: make its data row, then edit that row instead.
                e.Cancel = True
                m_adding = 1
                Try
                    OnUserAddedRow(New DataGridViewRowEventArgs(Rows(e.RowIndex)))
                Finally
                    m_adding = 0
                End Try
                BeginEdit(True)
                Return
            End If
            m_editReady = False
            m_editOld = Nothing
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then m_editOld = Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso TypeOf Rows(e.RowIndex).Cells(e.ColumnIndex) Is DataGridViewCheckBoxCell Then
                ' Mono toggles a check box from a True/False value alone: it starts from the cell's own.
                Dim cb As DataGridViewCheckBoxCell = DirectCast(Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)
                cb.EditingCellFormattedValue = UltraGridCell.ToBool(cb.Value)
                cb.EditingCellValueChanged = True
            End If
            MyBase.OnCellBeginEdit(e)
            Dim row As UltraGridRow = RowAt(e.RowIndex)
            If row Is Nothing OrElse e.ColumnIndex < 0 OrElse e.ColumnIndex >= Band.Columns.Count Then Return
            Dim cell As UltraGridCell = row.Cells(e.ColumnIndex)
            Dim st As ColumnStyle = cell.Style
            If st = ColumnStyle.DropDownList OrElse st = ColumnStyle.DropDownCalendar Then
                e.Cancel = True
                BeginInvoke(New Action(Of UltraGridCell)(AddressOf ShowDropDown), cell)
            End If
        End Sub

        Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
            MyBase.OnEditingControlShowing(e)
            If e.Control IsNot Nothing AndAlso Not m_hooked.Contains(e.Control) Then
                m_hooked.Add(e.Control)
                AddHandler e.Control.KeyPress, AddressOf EditorKeyPress
                AddHandler e.Control.TextChanged, AddressOf EditorTextChanged
            End If
            m_editReady = True
        End Sub

        Private Sub EditorKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If m_inKeyPress OrElse SeenKey(e) Then Return
            Grid.ForwardKeyPress(e)
        End Sub

        Private Sub EditorTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not m_editReady OrElse Not IsCurrentCellInEditMode OrElse CurrentCell Is Nothing Then Return
            Dim row As UltraGridRow = RowAt(CurrentCell.RowIndex)
            If row IsNot Nothing Then Grid.RaiseCellChange(row.Cells(CurrentCell.ColumnIndex))
        End Sub

        Friend Function EditingText(ByVal cell As UltraGridCell) As String
            If Not IsCurrentCellInEditMode OrElse CurrentCell Is Nothing OrElse EditingControl Is Nothing Then Return Nothing
            If TypeOf EditingControl Is CheckBox Then Return Nothing
            If CurrentCell.RowIndex <> cell.Row.Index OrElse CurrentCell.ColumnIndex <> cell.Column.Index Then Return Nothing
            Return EditingControl.Text
        End Function

        Protected Overrides Sub OnCurrentCellDirtyStateChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellDirtyStateChanged(e)
            If IsCurrentCellDirty AndAlso CurrentCell IsNot Nothing AndAlso TypeOf CurrentCell Is DataGridViewCheckBoxCell Then
                CommitEdit(DataGridViewDataErrorContexts.Commit)
                Dim row As UltraGridRow = RowAt(CurrentCell.RowIndex)
                If row IsNot Nothing Then Grid.RaiseCellChange(row.Cells(CurrentCell.ColumnIndex))
            End If
        End Sub

        Protected Overrides Sub OnCellValueChanged(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellValueChanged(e)
            If Grid.InSync Then Return
            Dim row As UltraGridRow = RowAt(e.RowIndex)
            If row Is Nothing OrElse e.ColumnIndex < 0 OrElse e.ColumnIndex >= Band.Columns.Count Then Return
            If m_editOld IsNot Nothing AndAlso Object.Equals(m_editOld, Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then Return
            m_editOld = Nothing
            Grid.RaiseCellUpdated(row.Cells(e.ColumnIndex))
        End Sub

        Protected Overrides Sub OnRowValidating(ByVal e As DataGridViewCellCancelEventArgs)
            MyBase.OnRowValidating(e)
            Dim row As UltraGridRow = RowAt(e.RowIndex)
            If row IsNot Nothing AndAlso Not Grid.BeforeCommit(row) Then e.Cancel = True
        End Sub

        Protected Overrides Sub OnRowValidated(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnRowValidated(e)
            Dim row As UltraGridRow = RowAt(e.RowIndex)
            If row IsNot Nothing AndAlso Grid.IsDirty(row) Then
                Try
                    Dim drv As DataRowView = TryCast(Rows(e.RowIndex).DataBoundItem, DataRowView)
                    If drv IsNot Nothing Then drv.EndEdit()
                Catch ex As Exception
                End Try
                Grid.AfterCommit(row)
            End If
        End Sub

        ' Mono makes the data row as soon as the add-row is entered; a real add-row makes it only
        ' when the user starts editing it (OnCellBeginEdit) and inserts it when it is
        ' committed. Mono ends the new row's edit by entering the add-row again: that commits it,
        ' once Mono has finished moving the current cell.
        Protected Overrides Sub OnUserAddedRow(ByVal e As DataGridViewRowEventArgs)
            If m_adding = 2 Then Return
            If m_adding = 0 Then
                If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf CommitAdded))
                Return
            End If
            m_adding = 2
            MyBase.OnUserAddedRow(e)
            Dim row As UltraGridRow = RowAt(Rows_.Count - 1)
            If row IsNot Nothing Then Grid.MarkInserted(row)
        End Sub

        Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
            Dim row As UltraGridRow = RowAt(e.RowIndex)
            Dim cell As UltraGridCell = Nothing
            If row IsNot Nothing AndAlso e.ColumnIndex >= 0 AndAlso e.ColumnIndex < Band.Columns.Count Then cell = row.Cells(e.ColumnIndex)
            Dim msg As String = If(e.Exception Is Nothing, "Data error", e.Exception.Message)
            Grid.RaiseError(msg, ErrorType.Data, row, cell)
        End Sub

        Protected Overrides Sub OnDataBindingComplete(ByVal e As DataGridViewBindingCompleteEventArgs)
            MyBase.OnDataBindingComplete(e)
            Dim row As UltraGridRow = Grid.ActiveRow
            If row IsNot Nothing AndAlso row.View Is Rows_.View AndAlso IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Grid.PushCurrentCell))
        End Sub

        Protected Overrides Sub OnSorted(ByVal e As EventArgs)
            MyBase.OnSorted(e)
            Grid.InvalidateViews()
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Grid.PushCurrentCell))
            Grid.RaiseSortChange(Band)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim img As Image = Grid.DisplayLayout.Appearance.ImageBackground
            If img Is Nothing OrElse Rows_.Count > 0 Then Return
            Dim top As Integer = If(ColumnHeadersVisible, ColumnHeadersHeight, 0) + If(AllowUserToAddRows, RowTemplate.Height, 0)
            Dim area As New Rectangle(0, top, ClientSize.Width, Math.Max(0, ClientSize.Height - top))
            If Grid.DisplayLayout.Appearance.ImageBackgroundStyle = ImageBackgroundStyle.Stretched Then
                e.Graphics.DrawImage(img, area)
            Else
                e.Graphics.DrawImage(img, area.Left + (area.Width - img.Width) \ 2, area.Top + (area.Height - img.Height) \ 2, img.Width, img.Height)
            End If
        End Sub

        ' Opens the pick list (ValueList) or the calendar of a cell under the cell, as a child of the view.
        Private m_popup As Control

        Private Sub ClosePopup()
            Dim p As Control = m_popup
            m_popup = Nothing
            If p Is Nothing Then Return
            Controls.Remove(p)
            p.Dispose()
            Focus()
        End Sub

        Friend Sub ShowDropDown(ByVal cell As UltraGridCell)
            ClosePopup()
            Dim r As Integer = cell.Row.Index
            Dim c As Integer = cell.Column.Index
            If r < 0 OrElse r >= RowCount OrElse c < 0 OrElse c >= ColumnCount Then Return
            Dim rect As Rectangle = GetCellDisplayRectangle(c, r, False)
            Dim ctl As Control
            If cell.Style = ColumnStyle.DropDownCalendar Then
                Dim cal As New MonthCalendar()
                cal.MaxSelectionCount = 1
                Dim d As Date
                If Date.TryParse(cell.Text, d) Then cal.SetDate(d)
                AddHandler cal.DateSelected, Sub(s As Object, a As DateRangeEventArgs)
                                                 ClosePopup()
                                                 If cell.Column.DataType Is GetType(String) Then
                                                     Grid.DropDownPicked(cell, a.Start.ToShortDateString())
                                                 Else
                                                     Grid.DropDownPicked(cell, a.Start.Date)
                                                 End If
                                             End Sub
                ctl = cal
            Else
                Dim items As ValueListItemsCollection = Nothing
                If cell.Column.ValueList IsNot Nothing Then items = cell.Column.ValueList.ValueListItems
                Dim lb As New ListBox()
                lb.IntegralHeight = False
                lb.Font = Font
                Dim n As Integer = 0
                If items IsNot Nothing Then n = items.Count
                For i As Integer = 0 To n - 1
                    lb.Items.Add(items(i).DisplayText)
                Next
                lb.Width = Math.Max(rect.Width, 120)
                lb.Height = Math.Min(Math.Max(n, 1), 10) * Math.Max(lb.ItemHeight, lb.Font.Height + 2) + 6
                lb.SelectedIndex = lb.Items.IndexOf(cell.Text)
                Dim pick As Action = Sub()
                                         Dim k As Integer = lb.SelectedIndex
                                         ClosePopup()
                                         If k >= 0 Then Grid.DropDownPicked(cell, items(k).DataValue)
                                     End Sub
                AddHandler lb.MouseClick, Sub(s As Object, a As MouseEventArgs) pick()
                AddHandler lb.KeyDown, Sub(s As Object, a As KeyEventArgs)
                                           If a.KeyCode = Keys.Enter Then pick()
                                       End Sub
                ctl = lb
            End If
            AddHandler ctl.KeyDown, Sub(s As Object, a As KeyEventArgs)
                                        If a.KeyCode = Keys.Escape Then ClosePopup()
                                    End Sub
            AddHandler ctl.LostFocus, Sub(s As Object, a As EventArgs)
                                          If m_popup Is s AndAlso IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf ClosePopup))
                                      End Sub
            Dim y As Integer = rect.Bottom
            If y + ctl.Height > ClientSize.Height AndAlso rect.Top - ctl.Height >= 0 Then y = rect.Top - ctl.Height
            ctl.Location = New Point(Math.Max(0, Math.Min(rect.Left, ClientSize.Width - ctl.Width)), y)
            m_popup = ctl
            Controls.Add(ctl)
            ctl.BringToFront()
            ctl.Focus()
        End Sub
    End Class

    ' Prints every band of the grid: page header, rows with column headers and band captions, footer.
    Friend Class GridPrintJob
        Private ReadOnly m_grid As UltraGrid
        Private ReadOnly m_info As LogicalPageLayoutInfo
        Private ReadOnly m_pd As PrintDocument
        Private ReadOnly m_lines As New List(Of Object())()
        Private m_next As Integer
        Private m_page As Integer
        Private m_scale As Single

        Friend Sub New(ByVal grid As UltraGrid, ByVal info As LogicalPageLayoutInfo, ByVal pd As PrintDocument)
            m_grid = grid
            m_info = info
            m_pd = pd
            AddHandler pd.BeginPrint, AddressOf OnBeginPrint
            AddHandler pd.PrintPage, AddressOf OnPrintPage
        End Sub

        Private Sub OnBeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
            If Not m_grid.RaiseBeforePrint(m_info, m_pd) Then
                e.Cancel = True
                Return
            End If
            m_lines.Clear()
            m_next = 0
            m_page = 0
            m_scale = 0
            AddRows(m_grid.Rows, m_grid.DisplayLayout.Bands(0), 0)
        End Sub

        ' A line is {kind, band, row, level}: kind "C" band caption, "H" column headers, "R" a row.
        Private Sub AddRows(ByVal rows As RowsCollection, ByVal band As UltraGridBand, ByVal level As Integer)
            If rows Is Nothing OrElse level > 8 Then Return
            If band.HeaderVisible Then m_lines.Add(New Object() {"C", band, Nothing, level})
            If band.ColHeadersVisible Then m_lines.Add(New Object() {"H", band, Nothing, level})
            For i As Integer = 0 To rows.Count - 1
                Dim r As UltraGridRow = rows(i)
                m_lines.Add(New Object() {"R", band, r, level})
                For Each cb As UltraGridChildBand In r.ChildBands
                    AddRows(cb.Rows, cb.Band, level + 1)
                Next
            Next
        End Sub

        Private Function BandWidth(ByVal band As UltraGridBand) As Integer
            Dim w As Integer = 0
            For Each c As UltraGridColumn In band.Columns.List
                If Not c.Hidden Then w += c.EffectiveWidth
            Next
            Return w
        End Function

        Private Sub OnPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            m_page += 1
            m_grid.RaiseLogicalPrintPage()
            Dim g As Graphics = e.Graphics
            Dim mb As Rectangle = e.MarginBounds
            If m_scale = 0 Then
                Dim widest As Integer = 1
                For Each b As UltraGridBand In m_grid.DisplayLayout.Bands.List
                    widest = Math.Max(widest, BandWidth(b) + 16 * b.Level)
                Next
                m_scale = 1
                ' Any positive FitWidthToPages scales the print to a single page width here, and a
                ' zero value leaves wide rows clipped at the margin. In Infragistics the value is
                ' the number of pages the grid's width may be spread over.
                If m_info.FitWidthToPages > 0 AndAlso widest > mb.Width Then m_scale = CSng(mb.Width / widest)
            End If
            Dim top As Integer = mb.Top
            Dim bottom As Integer = mb.Bottom
            If m_info.PageHeaderHeight > 0 Then
                Dim hr As New Rectangle(mb.Left, mb.Top, mb.Width, m_info.PageHeaderHeight)
                DrawBand(g, hr, m_info.PageHeader, m_info.PageHeaderAppearance, m_info.PageHeaderBorderStyle)
                top = hr.Bottom + 4
            End If
            If m_info.PageFooterHeight > 0 Then
                Dim fr As New Rectangle(mb.Left, mb.Bottom - m_info.PageFooterHeight, mb.Width, m_info.PageFooterHeight)
                Dim text As String = m_info.PageFooter
                If text IsNot Nothing Then text = text.Replace("<#>", m_page.ToString())
                DrawBand(g, fr, text, m_info.PageFooterAppearance, m_info.PageFooterBorderStyle)
                bottom = fr.Top - 4
            End If
            Using f As New Font(m_grid.Font.FontFamily, Math.Max(4.0F, m_grid.Font.SizeInPoints * m_scale))
                Using bf As New Font(f, FontStyle.Bold)
                    Dim lh As Integer = CInt(f.GetHeight(g) * 1.4F) + 1
                    Dim y As Integer = top
                    g.SetClip(New Rectangle(mb.Left, top, mb.Width, Math.Max(0, bottom - top)))
                    While m_next < m_lines.Count AndAlso y + lh <= bottom
                        Dim ln As Object() = m_lines(m_next)
                        Dim band As UltraGridBand = DirectCast(ln(1), UltraGridBand)
                        Dim x As Integer = mb.Left + CInt(16 * CInt(ln(3)) * m_scale)
                        Select Case CStr(ln(0))
                            Case "C"
                                Dim cr As New Rectangle(x, y, mb.Right - x, lh)
                                g.FillRectangle(Brushes.Gainsboro, cr)
                                DrawText(g, band.Header.Caption, bf, cr, CellFormat(HAlign.Left))
                            Case "H"
                                DrawCells(g, band, Nothing, x, y, lh, bf, True)
                            Case Else
                                DrawCells(g, band, DirectCast(ln(2), UltraGridRow), x, y, lh, f, False)
                        End Select
                        y += lh
                        m_next += 1
                    End While
                    g.ResetClip()
                End Using
            End Using
            e.HasMorePages = m_next < m_lines.Count
        End Sub

        Private Sub DrawCells(ByVal g As Graphics, ByVal band As UltraGridBand, ByVal row As UltraGridRow, ByVal x As Integer, ByVal y As Integer, ByVal lh As Integer, ByVal f As Font, ByVal header As Boolean)
            For Each c As UltraGridColumn In band.Columns.List
                If c.Hidden Then Continue For
                Dim w As Integer = CInt(c.EffectiveWidth * m_scale)
                Dim r As New Rectangle(x, y, w, lh)
                If header Then
                    g.FillRectangle(Brushes.LightGray, r)
                    DrawText(g, c.Header.Caption, f, r, CellFormat(HAlign.Left))
                Else
                    Dim al As HAlign = HAlign.Left
                    If c.HasCellAppearance Then al = c.CellAppearance.TextHAlign
                    DrawText(g, row.Cells(c.Index).Text, f, r, CellFormat(al))
                End If
                g.DrawRectangle(Pens.Gray, r)
                x += w
            Next
        End Sub

        ' Mono's printer graphics place text in other units than lines and fills, so text laid out in a
        ' rectangle was lost: it goes as a filled outline, which keeps to the page's units.
        Private Shared Sub DrawText(ByVal g As Graphics, ByVal text As String, ByVal f As Font, ByVal r As Rectangle, ByVal sf As StringFormat)
            If String.IsNullOrEmpty(text) Then Return
            Dim em As Single = f.GetHeight(g) * f.FontFamily.GetEmHeight(f.Style) / f.FontFamily.GetLineSpacing(f.Style)
            Using p As New Drawing2D.GraphicsPath()
                p.AddString(text, f.FontFamily, CInt(f.Style), em, New RectangleF(r.X, r.Y, r.Width, r.Height), sf)
                Dim clip As Region = g.Clip
                g.IntersectClip(r)
                g.FillPath(Brushes.Black, p)
                g.Clip = clip
            End Using
        End Sub

        Private Shared Function CellFormat(ByVal al As HAlign) As StringFormat
            Dim sf As New StringFormat(StringFormatFlags.NoWrap)
            sf.LineAlignment = StringAlignment.Center
            sf.Trimming = StringTrimming.EllipsisCharacter
            Select Case al
                Case HAlign.Center : sf.Alignment = StringAlignment.Center
                Case HAlign.Right : sf.Alignment = StringAlignment.Far
                Case Else : sf.Alignment = StringAlignment.Near
            End Select
            Return sf
        End Function

        ' Page header or footer: a stretched background picture, aligned text over it, an optional border.
        Private Sub DrawBand(ByVal g As Graphics, ByVal r As Rectangle, ByVal text As String, ByVal ap As Infragistics.Win.Appearance, ByVal border As UIElementBorderStyle)
            If ap IsNot Nothing AndAlso ap.ImageBackground IsNot Nothing Then
                g.DrawImage(ap.ImageBackground, r)
            End If
            If Not String.IsNullOrEmpty(text) Then
                Dim size As Single = 10
                If ap IsNot Nothing AndAlso ap.FontData IsNot Nothing AndAlso ap.FontData.SizeInPoints > 0 Then size = ap.FontData.SizeInPoints
                Dim sf As StringFormat = CellFormat(If(ap Is Nothing, HAlign.Left, ap.TextHAlign))
                sf.FormatFlags = 0
                Select Case If(ap Is Nothing, VAlign.Middle, ap.TextVAlign)
                    Case VAlign.Top : sf.LineAlignment = StringAlignment.Near
                    Case VAlign.Bottom : sf.LineAlignment = StringAlignment.Far
                    Case Else : sf.LineAlignment = StringAlignment.Center
                End Select
                Using f As New Font(m_grid.Font.FontFamily, size)
                    DrawText(g, text, f, r, sf)
                End Using
            End If
            If border <> UIElementBorderStyle.None AndAlso border <> UIElementBorderStyle.Default Then g.DrawRectangle(Pens.Black, r)
        End Sub
    End Class

    ' Hit-test result: the column, header, row and cell under a point of the grid.
    Friend Class GridElement
        Inherits Infragistics.Win.UIElement
        Private ReadOnly m_grid As UltraGrid
        Private ReadOnly m_column As UltraGridColumn
        Private ReadOnly m_row As UltraGridRow
        Private ReadOnly m_isHeader As Boolean

        Friend Sub New(ByVal grid As UltraGrid, ByVal column As UltraGridColumn, ByVal row As UltraGridRow, ByVal isHeader As Boolean)
            m_grid = grid
            m_column = column
            m_row = row
            m_isHeader = isHeader
        End Sub

        Public Overrides Function ElementFromPoint(ByVal point As Point) As Infragistics.Win.UIElement
            If m_grid Is Nothing OrElse Not m_grid.ClientRectangle.Contains(point) Then Return Nothing
            Dim v As GridView = m_grid.ViewAt(point)
            If v Is Nothing Then Return New GridElement(m_grid, Nothing, Nothing, False)
            Dim p As Point = v.PointToClient(m_grid.PointToScreen(point))
            Dim ht As DataGridView.HitTestInfo = v.HitTest(p.X, p.Y)
            Dim col As UltraGridColumn = Nothing
            If ht.ColumnIndex >= 0 AndAlso ht.ColumnIndex < v.Band.Columns.Count Then col = v.Band.Columns(ht.ColumnIndex)
            If ht.Type = DataGridViewHitTestType.ColumnHeader Then Return New GridElement(m_grid, col, Nothing, True)
            If ht.Type = DataGridViewHitTestType.Cell Then Return New GridElement(m_grid, col, v.RowAt(ht.RowIndex), False)
            If ht.Type = DataGridViewHitTestType.RowHeader Then Return New GridElement(m_grid, Nothing, v.RowAt(ht.RowIndex), False)
            Return New GridElement(m_grid, Nothing, Nothing, False)
        End Function

        Public Overrides Function GetContext(ByVal type As Type) As Object
            If type Is GetType(UltraGridColumn) Then Return m_column
            If type Is GetType(ColumnHeader) Then Return If(m_isHeader AndAlso m_column IsNot Nothing, m_column.Header, Nothing)
            If type Is GetType(UltraGridRow) Then Return m_row
            If type Is GetType(UltraGridCell) Then Return If(m_row IsNot Nothing AndAlso m_column IsNot Nothing, m_row.Cells(m_column.Index), Nothing)
            If type Is GetType(UltraGridBand) Then Return If(m_column IsNot Nothing, m_column.Band, Nothing)
            Return Nothing
        End Function
    End Class

    Public Class LayoutsCollection
        Private ReadOnly m_list As New List(Of UltraGridLayout)()
        Public Function [Add](ByVal layout As UltraGridLayout) As Integer
            m_list.Add(layout)
            Return m_list.Count - 1
        End Function
    End Class

    Public Class UltraGridLayout
        Private ReadOnly m_grid As UltraGrid
        Private m_appearance As New Infragistics.Win.Appearance()
        Private ReadOnly m_appearances As New AppearancesCollection()
        Private m_autoFit As AutoFitStyle
        Private ReadOnly m_bands As BandsCollection
        Private m_override As UltraGridOverride
        Private ReadOnly m_valueLists As New ValueListsCollection()

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
            m_override = New UltraGridOverride(Me)
            m_bands = New BandsCollection(Me)
            m_bands.Build(Nothing)
        End Sub

        Friend ReadOnly Property Grid As UltraGrid
            Get
                Return m_grid
            End Get
        End Property

        Friend Sub Changed()
            If m_grid IsNot Nothing Then m_grid.SyncView()
        End Sub

        Public Property [Appearance] As Infragistics.Win.Appearance
            Get
                Return m_appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_appearance = If(value, New Infragistics.Win.Appearance())
                Changed()
            End Set
        End Property

        Public ReadOnly Property [Appearances] As AppearancesCollection
            Get
                Return m_appearances
            End Get
        End Property

        Public Property [AutoFitStyle] As AutoFitStyle
            Get
                Return m_autoFit
            End Get
            Set(ByVal value As AutoFitStyle)
                m_autoFit = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property [Bands] As BandsCollection
            Get
                Return m_bands
            End Get
        End Property

        Public Property [Override] As UltraGridOverride
            Get
                Return m_override
            End Get
            Set(ByVal value As UltraGridOverride)
                m_override = If(value, New UltraGridOverride(Me))
                m_override.Owner = Me
                Changed()
            End Set
        End Property

        Public ReadOnly Property [UIElement] As Infragistics.Win.UIElement
            Get
                Return New GridElement(m_grid, Nothing, Nothing, False)
            End Get
        End Property

        Public ReadOnly Property [ValueLists] As ValueListsCollection
            Get
                Return m_valueLists
            End Get
        End Property

        ' Back to the defaults: appearances, override, value lists, band and column settings.
        Public Sub [Reset]()
            m_appearance = New Infragistics.Win.Appearance()
            m_appearances.Clear()
            m_autoFit = AutoFitStyle.None
            m_override.ResetValues()
            m_valueLists.Clear()
            For Each b As UltraGridBand In m_bands.List
                b.ResetSettings()
            Next
            Changed()
        End Sub
    End Class

    Public Class AppearancesCollection
        Private ReadOnly m_list As New List(Of Infragistics.Win.Appearance)()
        Public Function [Add](ByVal key As String) As Infragistics.Win.Appearance
            Dim a As New Infragistics.Win.Appearance()
            a.Key = key
            m_list.Add(a)
            Return a
        End Function
        Default Public ReadOnly Property [Item](ByVal key As String) As Infragistics.Win.Appearance
            Get
                For Each a As Infragistics.Win.Appearance In m_list
                    If String.Equals(a.Key, key, StringComparison.OrdinalIgnoreCase) Then Return a
                Next
                Throw New ArgumentException("Key not found: " & key, "key")
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As Infragistics.Win.Appearance
            Get
                Return m_list(index)
            End Get
        End Property
        Friend Sub Clear()
            m_list.Clear()
        End Sub
    End Class

    Public Class ValueListsCollection
        Private ReadOnly m_list As New List(Of Infragistics.Win.ValueList)()
        Public Function [Add](ByVal key As String) As Infragistics.Win.ValueList
            ' The key argument is ignored in this stub, so the new ValueList gets no Key.
            ' Infragistics sets the given key on the list it creates.
            Dim vl As New Infragistics.Win.ValueList()
            m_list.Add(vl)
            Return vl
        End Function
        Friend Sub Clear()
            m_list.Clear()
        End Sub
    End Class

    Public Class BandsCollection
        Private ReadOnly m_layout As UltraGridLayout
        Friend ReadOnly List As New List(Of UltraGridBand)()

        Friend Sub New(ByVal layout As UltraGridLayout)
            m_layout = layout
        End Sub

        ' Band 0 = the table; then every child relation, depth first. Band objects (and the
        ' settings made on them) are kept by position; their columns follow the new schema.
        Friend Sub Build(ByVal table As DataTable)
            Dim found As New List(Of Object())()
            found.Add(New Object() {table, Nothing, Nothing})
            If table IsNot Nothing Then AddChildren(table, 0, found, 1)
            For i As Integer = 0 To found.Count - 1
                If i >= List.Count Then List.Add(New UltraGridBand(m_layout))
                Dim parent As UltraGridBand = Nothing
                If found(i)(2) IsNot Nothing Then parent = List(CInt(found(i)(2)))
                List(i).Bind(i, DirectCast(found(i)(0), DataTable), DirectCast(found(i)(1), DataRelation), parent)
            Next
            While List.Count > found.Count
                List.RemoveAt(List.Count - 1)
            End While
        End Sub

        Private Sub AddChildren(ByVal table As DataTable, ByVal parentIndex As Integer, ByVal found As List(Of Object()), ByVal depth As Integer)
            If depth > 8 Then Return
            For Each rel As DataRelation In table.ChildRelations
                found.Add(New Object() {rel.ChildTable, rel, parentIndex})
                AddChildren(rel.ChildTable, found.Count - 1, found, depth + 1)
            Next
        End Sub

        Public ReadOnly Property [Count] As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraGridBand
            Get
                Return List(index)
            End Get
        End Property
    End Class

    Public Class UltraGridBand
        Private ReadOnly m_layout As UltraGridLayout
        Private ReadOnly m_columns As New ColumnsCollection()
        Private ReadOnly m_header As New BandHeader(Me)
        Private ReadOnly m_cardSettings As New CardSettings()
        Private m_override As UltraGridOverride
        Private m_colHeadersVisible As Boolean = True
        Private m_headerVisible As Boolean
        Private m_index As Integer
        Private m_table As DataTable
        Private m_relation As DataRelation
        Private m_parent As UltraGridBand
        Friend ReadOnly RowMap As New Dictionary(Of DataRow, UltraGridRow)()

        Friend Sub New(ByVal layout As UltraGridLayout)
            m_layout = layout
            m_override = New UltraGridOverride(layout)
        End Sub

        Friend Sub Bind(ByVal index As Integer, ByVal table As DataTable, ByVal relation As DataRelation, ByVal parent As UltraGridBand)
            m_index = index
            m_table = table
            m_relation = relation
            m_parent = parent
            RowMap.Clear()
            m_columns.List.Clear()
            If table IsNot Nothing Then
                For Each dc As DataColumn In table.Columns
                    m_columns.List.Add(New UltraGridColumn(Me, dc, m_columns.List.Count))
                Next
            End If
        End Sub

        Friend Sub ResetSettings()
            m_override.ResetValues()
            m_colHeadersVisible = True
            m_headerVisible = False
            m_header.ResetCaption()
            For Each c As UltraGridColumn In m_columns.List
                c.ResetSettings()
            Next
        End Sub

        Friend ReadOnly Property Layout As UltraGridLayout
            Get
                Return m_layout
            End Get
        End Property
        Friend ReadOnly Property Index As Integer
            Get
                Return m_index
            End Get
        End Property
        Friend ReadOnly Property Table As DataTable
            Get
                Return m_table
            End Get
        End Property
        Friend ReadOnly Property ParentRelation As DataRelation
            Get
                Return m_relation
            End Get
        End Property
        Friend ReadOnly Property ParentBand As UltraGridBand
            Get
                Return m_parent
            End Get
        End Property
        Friend ReadOnly Property Level As Integer
            Get
                If m_parent Is Nothing Then Return 0
                Return m_parent.Level + 1
            End Get
        End Property

        Friend Function ChildBandList() As List(Of UltraGridBand)
            Dim l As New List(Of UltraGridBand)()
            For Each b As UltraGridBand In m_layout.Bands.List
                If b.ParentBand Is Me Then l.Add(b)
            Next
            Return l
        End Function

        ' The one row object for a data row of this band.
        Friend Function RowFor(ByVal dr As DataRow, ByVal view As DataView, ByVal parent As UltraGridRow) As UltraGridRow
            Dim r As UltraGridRow = Nothing
            If Not RowMap.TryGetValue(dr, r) Then
                r = New UltraGridRow(Me, dr, view, parent)
                RowMap(dr) = r
            End If
            Return r
        End Function

        Friend Sub Changed()
            m_layout.Changed()
        End Sub

        Public ReadOnly Property [CardSettings] As CardSettings
            Get
                Return m_cardSettings
            End Get
        End Property
        Public Sub [ResetHeaderVisible]()
            HeaderVisible = False
        End Sub
        Public Property [ColHeadersVisible] As Boolean
            Get
                Return m_colHeadersVisible
            End Get
            Set(ByVal value As Boolean)
                m_colHeadersVisible = value
                Changed()
            End Set
        End Property
        Public ReadOnly Property [Columns] As ColumnsCollection
            Get
                Return m_columns
            End Get
        End Property
        Public ReadOnly Property [Header] As BandHeader
            Get
                Return m_header
            End Get
        End Property
        Public Property [HeaderVisible] As Boolean
            Get
                Return m_headerVisible
            End Get
            Set(ByVal value As Boolean)
                m_headerVisible = value
                Changed()
            End Set
        End Property
        Public Property [Override] As UltraGridOverride
            Get
                Return m_override
            End Get
            Set(ByVal value As UltraGridOverride)
                m_override = If(value, New UltraGridOverride(m_layout))
                m_override.Owner = m_layout
                Changed()
            End Set
        End Property
    End Class

    Public Class CardSettings
        ' Card view is not shown by this stand-in; nothing to reset.
        Public Sub [Reset]()
        End Sub
    End Class

    Public Class BandHeader
        Private ReadOnly m_band As UltraGridBand
        Private m_caption As String

        Friend Sub New(ByVal band As UltraGridBand)
            m_band = band
        End Sub
        Friend Sub ResetCaption()
            m_caption = Nothing
        End Sub
        ' Defaults to the band's table name.
        Public Property [Caption] As String
            Get
                If m_caption IsNot Nothing Then Return m_caption
                If m_band.Table IsNot Nothing Then Return m_band.Table.TableName
                Return ""
            End Get
            Set(ByVal value As String)
                m_caption = value
                m_band.Changed()
            End Set
        End Property
    End Class

    Public Class ColumnsCollection
        Friend ReadOnly List As New List(Of UltraGridColumn)()
        Public ReadOnly Property [Count] As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraGridColumn
            Get
                Return List(index)
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal key As String) As UltraGridColumn
            Get
                For Each c As UltraGridColumn In List
                    If String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase) Then Return c
                Next
                Throw New ArgumentException("Column not found: " & key, "key")
            End Get
        End Property
    End Class

    Public Class UltraGridColumn
        Private ReadOnly m_band As UltraGridBand
        Private ReadOnly m_dataColumn As DataColumn
        Private ReadOnly m_index As Integer
        Private ReadOnly m_header As ColumnHeader
        Private m_cellAppearance As Infragistics.Win.Appearance
        Private m_hidden As Boolean
        Private m_style As ColumnStyle
        Private m_valueList As Infragistics.Win.ValueList
        Private m_width As Integer
        Private m_autoWidth As Integer

        Friend Sub New(ByVal band As UltraGridBand, ByVal dc As DataColumn, ByVal index As Integer)
            m_band = band
            m_dataColumn = dc
            m_index = index
            m_header = New ColumnHeader(Me)
        End Sub

        Friend Sub ResetSettings()
            m_cellAppearance = Nothing
            m_hidden = False
            m_style = ColumnStyle.Default
            m_valueList = Nothing
            m_width = 0
            m_header.ResetValues()
        End Sub

        Friend ReadOnly Property Band As UltraGridBand
            Get
                Return m_band
            End Get
        End Property
        Friend ReadOnly Property Key As String
            Get
                Return m_dataColumn.ColumnName
            End Get
        End Property
        Friend ReadOnly Property DataColumn As DataColumn
            Get
                Return m_dataColumn
            End Get
        End Property
        Friend ReadOnly Property HasCellAppearance As Boolean
            Get
                Return m_cellAppearance IsNot Nothing
            End Get
        End Property

        ' The set width, or one measured from the caption and the first rows.
        Friend ReadOnly Property EffectiveWidth As Integer
            Get
                If m_width > 0 Then Return m_width
                If m_autoWidth = 0 Then
                    Using f As New Font(SystemFonts.DefaultFont, FontStyle.Regular)
                        Dim w As Integer = TextRenderer.MeasureText(m_header.Caption, f).Width + 24
                        Dim t As DataTable = m_band.Table
                        If t IsNot Nothing Then
                            For i As Integer = 0 To Math.Min(t.Rows.Count, 30) - 1
                                If t.Rows(i).RowState = DataRowState.Deleted Then Continue For
                                w = Math.Max(w, TextRenderer.MeasureText(DisplayTextOf(t.Rows(i)(m_dataColumn)), f).Width + 12)
                            Next
                        End If
                        m_autoWidth = Math.Max(40, Math.Min(w, 300))
                    End Using
                End If
                Return m_autoWidth
            End Get
        End Property

        ' The text shown for a value: the ValueList item's text, else the value's own text.
        Friend Function DisplayTextOf(ByVal value As Object) As String
            If value Is Nothing OrElse value Is DBNull.Value Then Return ""
            If m_valueList IsNot Nothing AndAlso m_valueList.ValueListItems IsNot Nothing Then
                Dim items As Infragistics.Win.ValueListItemsCollection = m_valueList.ValueListItems
                For i As Integer = 0 To items.Count - 1
                    If Object.Equals(items(i).DataValue, value) Then Return items(i).DisplayText
                Next
            End If
            Return Convert.ToString(value)
        End Function

        Friend Sub Changed()
            m_band.Changed()
        End Sub

        Public Property [CellAppearance] As Infragistics.Win.Appearance
            Get
                If m_cellAppearance Is Nothing Then m_cellAppearance = New Infragistics.Win.Appearance()
                Return m_cellAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_cellAppearance = value
                Changed()
            End Set
        End Property
        Public ReadOnly Property [DataType] As System.Type
            Get
                Return m_dataColumn.DataType
            End Get
        End Property
        Public ReadOnly Property [Header] As ColumnHeader
            Get
                Return m_header
            End Get
        End Property
        Public Property [Hidden] As Boolean
            Get
                Return m_hidden
            End Get
            Set(ByVal value As Boolean)
                m_hidden = value
                Changed()
            End Set
        End Property
        Public ReadOnly Property [Index] As Integer
            Get
                Return m_index
            End Get
        End Property
        Public ReadOnly Property [Layout] As UltraGridLayout
            Get
                Return m_band.Layout
            End Get
        End Property
        Public Property [Style] As ColumnStyle
            Get
                Return m_style
            End Get
            Set(ByVal value As ColumnStyle)
                m_style = value
                Changed()
            End Set
        End Property
        Public Property [ValueList] As Infragistics.Win.ValueList
            Get
                Return m_valueList
            End Get
            Set(ByVal value As Infragistics.Win.ValueList)
                m_valueList = value
                Changed()
            End Set
        End Property
        Public Property [Width] As Integer
            Get
                Return EffectiveWidth
            End Get
            Set(ByVal value As Integer)
                m_width = value
                Changed()
            End Set
        End Property
    End Class

    Public Class ColumnHeader
        Private ReadOnly m_column As UltraGridColumn
        Private m_caption As String
        Private m_enabled As Boolean = True

        Friend Sub New(ByVal column As UltraGridColumn)
            m_column = column
        End Sub
        Friend Sub ResetValues()
            m_caption = Nothing
            m_enabled = True
        End Sub
        ' Defaults to the data column's caption.
        Public Property [Caption] As String
            Get
                If m_caption IsNot Nothing Then Return m_caption
                Return m_column.DataColumn.Caption
            End Get
            Set(ByVal value As String)
                m_caption = value
                m_column.Changed()
            End Set
        End Property
        ' False: clicking the header does not sort.
        Public Property [Enabled] As Boolean
            Get
                Return m_enabled
            End Get
            Set(ByVal value As Boolean)
                m_enabled = value
                m_column.Changed()
            End Set
        End Property
    End Class

    ' Settings of a layout or a band; a band's own values win over the layout's.
    Public Class UltraGridOverride
        Friend Owner As UltraGridLayout
        Friend AllowAddNewValue As AllowAddNew?
        Friend AllowUpdateValue As DefaultableBoolean?
        Friend HeaderClickActionValue As HeaderClickAction?
        Friend MaxSelectedRowsValue As Integer?
        Friend RowSelectorsValue As DefaultableBoolean?
        Private m_allowColMoving As AllowColMoving
        Private m_allowColSwapping As AllowColSwapping
        Private m_borderStyleCell As Infragistics.Win.UIElementBorderStyle
        Private m_borderStyleRow As Infragistics.Win.UIElementBorderStyle
        Private m_cellAppearance As Infragistics.Win.Appearance
        Private m_maxSelectedCells As Integer
        Private m_rowAlternateAppearance As Infragistics.Win.Appearance
        Private m_rowAppearance As Infragistics.Win.Appearance
        Private m_tipStyleScroll As TipStyle

        Friend Sub New(ByVal owner As UltraGridLayout)
            Me.Owner = owner
        End Sub

        Friend Shared Function Pick(Of T As Structure)(ByVal own As T?, ByVal outer As T?, ByVal dflt As T) As T
            If own.HasValue Then Return own.Value
            If outer.HasValue Then Return outer.Value
            Return dflt
        End Function

        Friend Shared Function PickColor(ByVal own As Infragistics.Win.Appearance, ByVal outer As Infragistics.Win.Appearance) As Color
            If own IsNot Nothing AndAlso Not own.BackColor.IsEmpty Then Return own.BackColor
            If outer IsNot Nothing AndAlso Not outer.BackColor.IsEmpty Then Return outer.BackColor
            Return Color.Empty
        End Function

        Friend ReadOnly Property CellAppearanceOrNothing As Infragistics.Win.Appearance
            Get
                Return m_cellAppearance
            End Get
        End Property
        Friend ReadOnly Property RowAppearanceOrNothing As Infragistics.Win.Appearance
            Get
                Return m_rowAppearance
            End Get
        End Property
        Friend ReadOnly Property RowAlternateAppearanceOrNothing As Infragistics.Win.Appearance
            Get
                Return m_rowAlternateAppearance
            End Get
        End Property

        Private Sub Changed()
            If Owner IsNot Nothing Then Owner.Changed()
        End Sub

        Friend Sub ResetValues()
            AllowAddNewValue = Nothing
            AllowUpdateValue = Nothing
            HeaderClickActionValue = Nothing
            MaxSelectedRowsValue = Nothing
            RowSelectorsValue = Nothing
            m_allowColMoving = AllowColMoving.Default
            m_allowColSwapping = AllowColSwapping.Default
            m_borderStyleCell = Infragistics.Win.UIElementBorderStyle.Default
            m_borderStyleRow = Infragistics.Win.UIElementBorderStyle.Default
            m_cellAppearance = Nothing
            m_maxSelectedCells = 0
            m_rowAlternateAppearance = Nothing
            m_rowAppearance = Nothing
            m_tipStyleScroll = TipStyle.Default
        End Sub

        Public Sub [Reset]()
            ResetValues()
            Changed()
        End Sub
        Public Property [AllowAddNew] As AllowAddNew
            Get
                Return If(AllowAddNewValue, AllowAddNew.Default)
            End Get
            Set(ByVal value As AllowAddNew)
                AllowAddNewValue = value
                Changed()
            End Set
        End Property
        Public Property [AllowColMoving] As AllowColMoving
            Get
                Return m_allowColMoving
            End Get
            Set(ByVal value As AllowColMoving)
                ' This value is only stored, and no view reads it, so users can never move columns
                ' (GridView keeps AllowUserToOrderColumns off) whatever is set. In Infragistics
                ' this setting decides whether column headers can be dragged to new places.
                m_allowColMoving = value
            End Set
        End Property
        Public Property [AllowColSwapping] As AllowColSwapping
            Get
                Return m_allowColSwapping
            End Get
            Set(ByVal value As AllowColSwapping)
                ' This value is only stored, and no view reads it. In Infragistics it governs
                ' whether the user may swap columns through the header.
                m_allowColSwapping = value
            End Set
        End Property
        Public Property [AllowUpdate] As Infragistics.Win.DefaultableBoolean
            Get
                Return If(AllowUpdateValue, Infragistics.Win.DefaultableBoolean.Default)
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                AllowUpdateValue = value
                Changed()
            End Set
        End Property
        Public Property [BorderStyleCell] As Infragistics.Win.UIElementBorderStyle
            Get
                Return m_borderStyleCell
            End Get
            Set(ByVal value As Infragistics.Win.UIElementBorderStyle)
                ' This value is only stored: cell borders are drawn with DataGridView's own grid
                ' lines whatever is set, while Infragistics draws the chosen cell border style.
                m_borderStyleCell = value
            End Set
        End Property
        Public Property [BorderStyleRow] As Infragistics.Win.UIElementBorderStyle
            Get
                Return m_borderStyleRow
            End Get
            Set(ByVal value As Infragistics.Win.UIElementBorderStyle)
                ' This value is only stored: row borders look the same whatever is set, while
                ' Infragistics draws the chosen row border style.
                m_borderStyleRow = value
            End Set
        End Property
        Public Property [CellAppearance] As Infragistics.Win.Appearance
            Get
                If m_cellAppearance Is Nothing Then m_cellAppearance = New Infragistics.Win.Appearance()
                Return m_cellAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_cellAppearance = value
                Changed()
            End Set
        End Property
        Public Property [HeaderClickAction] As HeaderClickAction
            Get
                Return If(HeaderClickActionValue, HeaderClickAction.Default)
            End Get
            Set(ByVal value As HeaderClickAction)
                HeaderClickActionValue = value
                Changed()
            End Set
        End Property
        Public Property [MaxSelectedCells] As Integer
            Get
                Return m_maxSelectedCells
            End Get
            Set(ByVal value As Integer)
                ' This value is only stored: selection here is kept by rows only and cells are
                ' never selected, so no limit on selected cells applies. Infragistics enforces
                ' this limit when the user selects cells.
                m_maxSelectedCells = value
            End Set
        End Property
        Public Property [MaxSelectedRows] As Integer
            Get
                Return If(MaxSelectedRowsValue, 0)
            End Get
            Set(ByVal value As Integer)
                MaxSelectedRowsValue = value
            End Set
        End Property
        Public Property [RowAlternateAppearance] As Infragistics.Win.Appearance
            Get
                If m_rowAlternateAppearance Is Nothing Then m_rowAlternateAppearance = New Infragistics.Win.Appearance()
                Return m_rowAlternateAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_rowAlternateAppearance = value
                Changed()
            End Set
        End Property
        Public Property [RowAppearance] As Infragistics.Win.Appearance
            Get
                If m_rowAppearance Is Nothing Then m_rowAppearance = New Infragistics.Win.Appearance()
                Return m_rowAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_rowAppearance = value
                Changed()
            End Set
        End Property
        Public Property [RowSelectors] As Infragistics.Win.DefaultableBoolean
            Get
                Return If(RowSelectorsValue, Infragistics.Win.DefaultableBoolean.Default)
            End Get
            Set(ByVal value As Infragistics.Win.DefaultableBoolean)
                RowSelectorsValue = value
                Changed()
            End Set
        End Property
        Public Property [TipStyleScroll] As TipStyle
            Get
                Return m_tipStyleScroll
            End Get
            Set(ByVal value As TipStyle)
                ' This value is only stored: no scroll tip is ever shown here, whatever is set.
                m_tipStyleScroll = value
            End Set
        End Property
        Public Sub [ResetCellAppearance]()
            m_cellAppearance = Nothing
            Changed()
        End Sub
    End Class

    ' Live view of a band's rows: the count and order follow the bound DataView.
    Public Class RowsCollection
        Implements IEnumerable(Of UltraGridRow)
        Private ReadOnly m_grid As UltraGrid
        Private ReadOnly m_band As UltraGridBand
        Private ReadOnly m_view As DataView
        Private ReadOnly m_parent As UltraGridRow

        Friend Sub New(ByVal grid As UltraGrid, ByVal band As UltraGridBand, ByVal view As DataView, ByVal parent As UltraGridRow)
            m_grid = grid
            m_band = band
            m_view = view
            m_parent = parent
        End Sub

        Friend ReadOnly Property View As DataView
            Get
                Return m_view
            End Get
        End Property

        ' Every band is always shown expanded; rebuilding the sections picks up new child rows.
        Public Sub [ExpandAll](ByVal recursive As Boolean)
            ' The recursive argument is ignored in this stub: every level is shown expanded either
            ' way. In Infragistics, ExpandAll(False) expands only this collection's rows.
            m_grid.RefreshSections()
        End Sub
        Public ReadOnly Property [Count] As Integer
            Get
                If m_view Is Nothing Then Return 0
                Return m_view.Count
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraGridRow
            Get
                If m_view Is Nothing Then Throw New ArgumentOutOfRangeException("index")
                Dim r As UltraGridRow = m_band.RowFor(m_view(index).Row, m_view, m_parent)
                r.IndexHint = index
                Return r
            End Get
        End Property
        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of UltraGridRow) Implements IEnumerable(Of UltraGridRow).GetEnumerator
            Dim l As New List(Of UltraGridRow)()
            For i As Integer = 0 To Count - 1
                l.Add(Item(i))
            Next
            Return l.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Selected
        Private ReadOnly m_rows As SelectedRowsCollection
        Friend Sub New(ByVal grid As UltraGrid)
            m_rows = New SelectedRowsCollection(grid)
        End Sub
        Public ReadOnly Property [Rows] As SelectedRowsCollection
            Get
                Return m_rows
            End Get
        End Property
    End Class

    Public Class SelectedRowsCollection
        Implements IEnumerable(Of UltraGridRow)
        Private ReadOnly m_grid As UltraGrid
        Friend Sub New(ByVal grid As UltraGrid)
            m_grid = grid
        End Sub
        Public ReadOnly Property [Count] As Integer
            Get
                m_grid.PurgeSelection()
                Return m_grid.SelectedList.Count
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraGridRow
            Get
                m_grid.PurgeSelection()
                Return m_grid.SelectedList(index)
            End Get
        End Property
        Public Sub [Clear]()
            m_grid.SetSelection(New List(Of UltraGridRow)())
        End Sub
        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of UltraGridRow) Implements IEnumerable(Of UltraGridRow).GetEnumerator
            m_grid.PurgeSelection()
            Return New List(Of UltraGridRow)(m_grid.SelectedList).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ' One data row of a band (the same object for the same DataRow while the grid stays bound).
    Public Class UltraGridRow
        Private ReadOnly m_band As UltraGridBand
        Private ReadOnly m_dataRow As DataRow
        Private ReadOnly m_view As DataView
        Private ReadOnly m_parent As UltraGridRow
        Private m_appearance As Infragistics.Win.Appearance
        Private m_cells As CellsCollection
        Private m_childBands As ChildBandsCollection
        Friend IndexHint As Integer

        Public Sub New()
        End Sub

        Friend Sub New(ByVal band As UltraGridBand, ByVal dr As DataRow, ByVal view As DataView, ByVal parent As UltraGridRow)
            m_band = band
            m_dataRow = dr
            m_view = view
            m_parent = parent
        End Sub

        Friend ReadOnly Property Band As UltraGridBand
            Get
                Return m_band
            End Get
        End Property
        Friend ReadOnly Property DataRow As DataRow
            Get
                Return m_dataRow
            End Get
        End Property
        Friend ReadOnly Property View As DataView
            Get
                Return m_view
            End Get
        End Property
        Friend ReadOnly Property ParentRow As UltraGridRow
            Get
                Return m_parent
            End Get
        End Property
        Friend ReadOnly Property Grid As UltraGrid
            Get
                Return m_band.Layout.Grid
            End Get
        End Property
        Friend ReadOnly Property HasAppearance As Boolean
            Get
                Return m_appearance IsNot Nothing
            End Get
        End Property
        Friend Function CellIfCreated(ByVal index As Integer) As UltraGridCell
            If m_cells Is Nothing Then Return Nothing
            Return m_cells.IfCreated(index)
        End Function

        Public Function [Activate]() As Boolean
            If Grid Is Nothing Then Return False
            Grid.ActiveRow = Me
            Return Grid.ActiveRow Is Me
        End Function
        Public Property [Appearance] As Infragistics.Win.Appearance
            Get
                If m_appearance Is Nothing Then m_appearance = New Infragistics.Win.Appearance()
                Return m_appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_appearance = value
                If Grid IsNot Nothing Then Grid.InvalidateViews()
            End Set
        End Property
        Public Function [Delete]() As Boolean
            If Grid Is Nothing Then Return False
            Return Grid.DeleteRows(New List(Of UltraGridRow)(New UltraGridRow() {Me}))
        End Function
        ' Position in the bound table (DataTable/DataSet) or in the given DataView.
        Public ReadOnly Property [ListIndex] As Integer
            Get
                If m_band Is Nothing Then Return -1
                If m_band.Index = 0 AndAlso Grid IsNot Nothing AndAlso Grid.OwnView Then Return m_dataRow.Table.Rows.IndexOf(m_dataRow)
                Return Index
            End Get
        End Property
        Public ReadOnly Property [ListObject] As Object
            Get
                Dim i As Integer = Index
                If i < 0 Then Return Nothing
                Return m_view(i)
            End Get
        End Property
        Public Function [Update]() As Boolean
            If Grid Is Nothing Then Return False
            Return Grid.CommitRow(Me, True)
        End Function
        Public ReadOnly Property [Cells] As CellsCollection
            Get
                If m_cells Is Nothing Then m_cells = New CellsCollection(Me)
                Return m_cells
            End Get
        End Property
        Public ReadOnly Property [ChildBands] As ChildBandsCollection
            Get
                If m_childBands Is Nothing Then
                    m_childBands = New ChildBandsCollection()
                    Dim drv As DataRowView = TryCast(ListObject, DataRowView)
                    If drv IsNot Nothing Then
                        For Each b As UltraGridBand In m_band.ChildBandList()
                            Dim cv As DataView = drv.CreateChildView(b.ParentRelation)
                            m_childBands.List.Add(New UltraGridChildBand(b, New RowsCollection(Grid, b, cv, Me)))
                        Next
                    End If
                End If
                Return m_childBands
            End Get
        End Property
        ' Display position in its rows collection; -1 once the row has left the view.
        Public ReadOnly Property [Index] As Integer
            Get
                If m_view Is Nothing Then Return -1
                Dim n As Integer = m_view.Count
                If IndexHint >= 0 AndAlso IndexHint < n AndAlso m_view(IndexHint).Row Is m_dataRow Then Return IndexHint
                For i As Integer = 0 To n - 1
                    If m_view(i).Row Is m_dataRow Then
                        IndexHint = i
                        Return i
                    End If
                Next
                Return -1
            End Get
        End Property
        Public Property [Selected] As Boolean
            Get
                Return Grid IsNot Nothing AndAlso Grid.SelectedList.Contains(Me)
            End Get
            Set(ByVal value As Boolean)
                If Grid IsNot Nothing Then Grid.SetRowSelected(Me, value)
            End Set
        End Property
    End Class

    ' Group-by rows are never produced (grouping is not offered); the type exists for type checks.
    Public Class UltraGridGroupByRow
        Inherits UltraGridRow
    End Class

    Public Class ChildBandsCollection
        Implements IEnumerable(Of UltraGridChildBand)
        Friend ReadOnly List As New List(Of UltraGridChildBand)()
        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of UltraGridChildBand) Implements IEnumerable(Of UltraGridChildBand).GetEnumerator
            Return List.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class UltraGridChildBand
        Private ReadOnly m_band As UltraGridBand
        Private ReadOnly m_rows As RowsCollection
        Friend Sub New(ByVal band As UltraGridBand, ByVal rows As RowsCollection)
            m_band = band
            m_rows = rows
        End Sub
        Friend ReadOnly Property Band As UltraGridBand
            Get
                Return m_band
            End Get
        End Property
        Public ReadOnly Property [Rows] As RowsCollection
            Get
                Return m_rows
            End Get
        End Property
    End Class

    Public Class CellsCollection
        Implements IEnumerable(Of UltraGridCell)
        Private ReadOnly m_row As UltraGridRow
        Private ReadOnly m_cells As UltraGridCell()

        Friend Sub New(ByVal row As UltraGridRow)
            m_row = row
            ReDim m_cells(row.Band.Columns.Count - 1)
        End Sub
        Friend Function IfCreated(ByVal index As Integer) As UltraGridCell
            If index < 0 OrElse index >= m_cells.Length Then Return Nothing
            Return m_cells(index)
        End Function
        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraGridCell
            Get
                If m_cells(index) Is Nothing Then m_cells(index) = New UltraGridCell(m_row, m_row.Band.Columns(index))
                Return m_cells(index)
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal key As String) As UltraGridCell
            Get
                Return Item(m_row.Band.Columns(key).Index)
            End Get
        End Property
        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of UltraGridCell) Implements IEnumerable(Of UltraGridCell).GetEnumerator
            Dim l As New List(Of UltraGridCell)()
            For i As Integer = 0 To m_cells.Length - 1
                l.Add(Item(i))
            Next
            Return l.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ' A cell reads and writes its row's DataRow.
    Public Class UltraGridCell
        Private ReadOnly m_row As UltraGridRow
        Private ReadOnly m_column As UltraGridColumn
        Private m_appearance As Infragistics.Win.Appearance
        Private m_style As ColumnStyle?

        Public Sub New()
        End Sub

        Friend Sub New(ByVal row As UltraGridRow, ByVal column As UltraGridColumn)
            m_row = row
            m_column = column
        End Sub

        Friend ReadOnly Property HasAppearance As Boolean
            Get
                Return m_appearance IsNot Nothing
            End Get
        End Property

        Friend Shared Function ToBool(ByVal value As Object) As Boolean
            If value Is Nothing OrElse value Is DBNull.Value Then Return False
            If TypeOf value Is Boolean Then Return DirectCast(value, Boolean)
            If TypeOf value Is String Then
                Dim s As String = DirectCast(value, String).Trim().ToLowerInvariant()
                Return s = "true" OrElse s = "yes" OrElse (s.Length > 0 AndAlso s <> "0" AndAlso s <> "false" AndAlso s <> "no" AndAlso Char.IsDigit(s(s.Length - 1)))
            End If
            Try
                Return Convert.ToDouble(value) <> 0
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Property [Activated] As Boolean
            Get
                Return m_row.Grid IsNot Nothing AndAlso m_row.Grid.ActiveCell Is Me
            End Get
            Set(ByVal value As Boolean)
                If m_row.Grid Is Nothing Then Return
                If value Then
                    m_row.Grid.ActiveCell = Me
                ElseIf m_row.Grid.ActiveCell Is Me Then
                    m_row.Grid.ActiveCell = Nothing
                End If
            End Set
        End Property
        Public Property [Appearance] As Infragistics.Win.Appearance
            Get
                If m_appearance Is Nothing Then m_appearance = New Infragistics.Win.Appearance()
                Return m_appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_appearance = value
                If m_row.Grid IsNot Nothing Then m_row.Grid.InvalidateViews()
            End Set
        End Property
        Public ReadOnly Property [Column] As UltraGridColumn
            Get
                Return m_column
            End Get
        End Property
        Public ReadOnly Property [Row] As UltraGridRow
            Get
                Return m_row
            End Get
        End Property
        ' The cell's own editor style, else the column's.
        Public Property [Style] As ColumnStyle
            Get
                Return If(m_style, m_column.Style)
            End Get
            Set(ByVal value As ColumnStyle)
                m_style = value
            End Set
        End Property
        ' The text shown (while the cell is being edited: the editor's text).
        Public ReadOnly Property [Text] As String
            Get
                Dim g As UltraGrid = m_row.Grid
                If g IsNot Nothing Then
                    Dim v As GridView = g.ViewOf(m_row)
                    If v IsNot Nothing Then
                        Dim t As String = v.EditingText(Me)
                        If t IsNot Nothing Then Return t
                    End If
                End If
                Return m_column.DisplayTextOf(Value)
            End Get
        End Property
        Public Property [Value] As Object
            Get
                Dim dr As DataRow = m_row.DataRow
                If dr.RowState = DataRowState.Deleted Then Return dr(m_column.DataColumn, DataRowVersion.Original)
                If dr.RowState = DataRowState.Detached AndAlso Not dr.HasVersion(DataRowVersion.Proposed) Then Return DBNull.Value
                Return dr(m_column.DataColumn)
            End Get
            Set(ByVal value As Object)
                m_row.DataRow(m_column.DataColumn) = If(value, DBNull.Value)
                If m_row.Grid IsNot Nothing Then m_row.Grid.RaiseCellUpdated(Me)
            End Set
        End Property
    End Class

    Public Class DataErrorInfo
        Private ReadOnly m_row As UltraGridRow
        Private ReadOnly m_cell As UltraGridCell
        Public Sub New()
        End Sub
        Friend Sub New(ByVal row As UltraGridRow, ByVal cell As UltraGridCell)
            m_row = row
            m_cell = cell
        End Sub
        Public ReadOnly Property [Cell] As UltraGridCell
            Get
                Return m_cell
            End Get
        End Property
        Public ReadOnly Property [Row] As UltraGridRow
            Get
                Return m_row
            End Get
        End Property
    End Class

    ' Page header and footer of a print: heights in 1/100 inch, text (footer "<#>" = page number).
    Public Class LogicalPageLayoutInfo
        Public Property [ClippingOverride] As ClippingOverride
        Public Property [FitWidthToPages] As Integer
        Public Property [PageFooter] As String
        Public Property [PageFooterAppearance] As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Public Property [PageFooterBorderStyle] As Infragistics.Win.UIElementBorderStyle
        Public Property [PageFooterHeight] As Integer
        Public Property [PageHeader] As String
        Public Property [PageHeaderAppearance] As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Public Property [PageHeaderBorderStyle] As Infragistics.Win.UIElementBorderStyle
        Public Property [PageHeaderHeight] As Integer
    End Class
    Public Enum TipStyle
        [Default]
        [Show]
        [Hide]
    End Enum
    Public Enum HeaderClickAction
        [Default]
        [Select]
        [SortSingle]
        [SortMulti]
    End Enum
    Public Enum AutoFitStyle
        [None]
        [ResizeAllColumns]
        [ExtendLastColumn]
    End Enum
    Public Enum UltraGridAction
        [EnterEditMode]
        [EnterEditModeAndDropdown]
    End Enum
    Public Enum ColumnStyle
        [Default]
        [Edit]
        [CheckBox]
        [DropDownList]
        [DropDownCalendar]
    End Enum
    Public Enum AllowColSwapping
        [Default]
        [NotAllowed]
    End Enum
    Public Enum AllowColMoving
        [Default]
        [NotAllowed]
    End Enum
    Public Enum AllowAddNew
        [Default]
        [No]
        [Yes]
        [FixedAddRowOnTop]
    End Enum
    Public Enum ClippingOverride
        [Default]
        [No]
        [Yes]
    End Enum
    Public Class AfterSelectChangeEventArgs
        Inherits System.EventArgs
    End Class
    ''' <summary>
    ''' In this stub, handlers get neither the new selection nor its type, so they cannot see which
    ''' rows are about to be selected before they cancel. Infragistics passes both to
    ''' BeforeSelectChange.
    ''' </summary>
    Public Class BeforeSelectChangeEventArgs
        Inherits System.ComponentModel.CancelEventArgs
    End Class
    Public Class CancelableCellEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private ReadOnly m_cell As UltraGridCell
        Public Sub New()
        End Sub
        Friend Sub New(ByVal cell As UltraGridCell)
            m_cell = cell
        End Sub
        Public ReadOnly Property [Cell] As UltraGridCell
            Get
                Return m_cell
            End Get
        End Property
    End Class
    Public Class CancelableRowEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private ReadOnly m_row As UltraGridRow
        Public Sub New()
        End Sub
        Friend Sub New(ByVal row As UltraGridRow)
            m_row = row
        End Sub
        Public ReadOnly Property [Row] As UltraGridRow
            Get
                Return m_row
            End Get
        End Property
    End Class
    Public Class CancelablePrintEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private ReadOnly m_info As LogicalPageLayoutInfo
        Private ReadOnly m_pd As System.Drawing.Printing.PrintDocument
        Public Sub New()
        End Sub
        Friend Sub New(ByVal info As LogicalPageLayoutInfo, ByVal pd As System.Drawing.Printing.PrintDocument)
            m_info = info
            m_pd = pd
        End Sub
        Public ReadOnly Property [DefaultLogicalPageLayoutInfo] As LogicalPageLayoutInfo
            Get
                Return m_info
            End Get
        End Property
        Public ReadOnly Property [PrintDocument] As System.Drawing.Printing.PrintDocument
            Get
                Return m_pd
            End Get
        End Property
    End Class
    Public Class CancelablePrintPreviewEventArgs
        Inherits CancelablePrintEventArgs
        Public Sub New()
        End Sub
        Friend Sub New(ByVal info As LogicalPageLayoutInfo, ByVal pd As System.Drawing.Printing.PrintDocument)
            MyBase.New(info, pd)
        End Sub
    End Class
    Public Class CancelableLogicalPrintPageEventArgs
        Inherits System.ComponentModel.CancelEventArgs
    End Class
    Public Class CellEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_cell As UltraGridCell
        Public Sub New()
        End Sub
        Friend Sub New(ByVal cell As UltraGridCell)
            m_cell = cell
        End Sub
        Public ReadOnly Property [Cell] As UltraGridCell
            Get
                Return m_cell
            End Get
        End Property
    End Class
    Public Class RowEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_row As UltraGridRow
        Public Sub New()
        End Sub
        Friend Sub New(ByVal row As UltraGridRow)
            m_row = row
        End Sub
        Public ReadOnly Property [Row] As UltraGridRow
            Get
                Return m_row
            End Get
        End Property
    End Class
    Public Class BandEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_band As UltraGridBand
        Public Sub New()
        End Sub
        Friend Sub New(ByVal band As UltraGridBand)
            m_band = band
        End Sub
        ''' <summary>
        ''' Band is Friend here, so a program's AfterSortChange handler cannot read which band was
        ''' sorted. In Infragistics, BandEventArgs.Band is public.
        ''' </summary>
        Friend ReadOnly Property Band As UltraGridBand
            Get
                Return m_band
            End Get
        End Property
    End Class
    Public Class BeforeRowsDeletedEventArgs
        Inherits System.ComponentModel.CancelEventArgs
    End Class
    Public Class ErrorEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_info As DataErrorInfo
        Private ReadOnly m_type As ErrorType
        Public Sub New()
        End Sub
        Friend Sub New(ByVal text As String, ByVal type As ErrorType, ByVal info As DataErrorInfo)
            ErrorText = text
            m_type = type
            m_info = info
        End Sub
        Public ReadOnly Property [DataErrorInfo] As DataErrorInfo
            Get
                Return m_info
            End Get
        End Property
        Public Property [ErrorText] As String
        Public ReadOnly Property [ErrorType] As ErrorType
            Get
                Return m_type
            End Get
        End Property
    End Class
    Public Enum ErrorType
        [Generic]
        [Data]
        [Printing]
        [Export]
    End Enum
    Public Class InitializeLayoutEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_layout As UltraGridLayout
        Public Sub New()
        End Sub
        Friend Sub New(ByVal layout As UltraGridLayout)
            m_layout = layout
        End Sub
        Public ReadOnly Property [Layout] As UltraGridLayout
            Get
                Return m_layout
            End Get
        End Property
    End Class
End Namespace
