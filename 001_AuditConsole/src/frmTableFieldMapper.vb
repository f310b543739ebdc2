Imports CommonRoutines.Globals
Imports DataTransforms.LoadHelpers
Imports DataTransforms.Win32

''' <summary>
''' Dialog class for editing the label mappings. The grid is bound to m_GridDataTable, so adding,
''' removing and clearing rows works on the DataTable and the grid follows it. Nothing reaches the
''' database until OK is clicked.
''' </summary>
Public Class frmTableFieldMapper
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix for the method names passed to Trace.WriteLine and LogError, so each message shows
    ''' where it came from.
    ''' </summary>
    Private Const cMyClass As String = "frmTableFieldMapper."

    ''' <summary>
    ''' Must be set by the caller before the form is shown, because the Load handler uses it to
    ''' build the schema tree and to read ctlColumnMap.
    ''' </summary>
    Public db As DBAccess

    ' Colors for grid
    Private m_MainGridColor As Drawing.Color
    Private m_AltGridColor As Drawing.Color

    ' Track index for grid
    Private m_TrackIndex As Integer = -1

    ' Tree refresh thread object (Version 5.1.1.2)
    Private m_RefreshThread As System.Threading.Thread
    ' Flag if refresh (Version 5.1.1.2)
    Private m_RefreshRequired As Boolean = True
    ' Data table for grid
    Private m_GridDataTable As DataTable


#Region "  Designer generated code"

    ''' <summary>
    ''' InitializeComponent has to run before Initialize, because Initialize sets properties on
    ''' UltraGrid1 and UltraTree1, which are created there.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Initialize()

    End Sub

    ''' <summary>
    ''' The setter writes the color straight into the grid layout. Initialize runs inside the
    ''' constructor, before a caller can set this property, so the value given here is the one that
    ''' ends up on the grid.
    ''' </summary>
    Public WriteOnly Property MainGridColor() As System.Drawing.Color
        ' Set main grid color
        Set(ByVal Value As System.Drawing.Color)
            m_MainGridColor = Value
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
        End Set
    End Property

    ''' <summary>
    ''' Same as MainGridColor, but for the alternate-row appearance.
    ''' </summary>
    Public WriteOnly Property AltGridColor() As System.Drawing.Color
        ' Set alternate grid color
        Set(ByVal Value As System.Drawing.Color)
            m_AltGridColor = Value
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
        End Set
    End Property

#End Region

#Region "  Current mappings methods"

    ''' <summary>
    ''' Reads every ctlColumnMap row into a new two-column DataTable and binds it to the grid. Each
    ''' row's first grid column joins Table and Column in the form that btnOK_Click and
    ''' SelectTreeNode later split apart again.
    ''' </summary>
    Private Sub LoadCurrentMappings()
        ' Load existing mappings into grid
        Try
            ' Load current mappings table
            Dim CurrentMaps As New DataTable
            ' Uses db, so db must already be assigned. If the query throws, m_GridDataTable stays
            ' Nothing and the grid stays unbound.
            db.FillDataTable("SELECT [Table], [Column], ColumnHeading FROM ctlColumnMap", CurrentMaps)
            ' Add Table/Fields grid
            m_GridDataTable = New DataTable
            ' Add defined table/field name label
            m_GridDataTable.Columns.Add("Table / Field", System.Type.GetType("System.String"))
            ' Add defined friendly name label
            m_GridDataTable.Columns.Add("Friendly name", System.Type.GetType("System.String"))
            ' For example, Table "Asset", Column "Serial", ColumnHeading "Serial No" becomes the
            ' grid row "Asset.[Serial]" | "Serial No".
            Dim GridRow As DataRow
            ' Loop thru each current mapping
            For Each CurrentMapRow As DataRow In CurrentMaps.Rows
                ' Create table / field name
                GridRow = m_GridDataTable.NewRow
                ' Set row column 1 data
                GridRow(0) = CType(CurrentMapRow(0), String) & ".[" & CType(CurrentMapRow(1), String) & "]"
                ' Set row column 2 data
                GridRow(1) = CType(CurrentMapRow(2), String)
                ' Add row to column
                m_GridDataTable.Rows.Add(GridRow)
            Next
            ' Set grid datasource
            UltraGrid1.DataSource = m_GridDataTable
            ' Set Clear All button state
            SetClearButton()
        Catch ex As Exception
            ' A null value in any of the three columns makes the CType to String throw. The
            ' exception is logged here, and the DataSource assignment is skipped.
            LogError(cMyClass & "LoadCurrentMappings", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' m_RefreshRequired starts as True and is cleared before the load, so the schema tree is
    ''' filled at most once per form instance. frmLoadDBSchema fills UltraTree1 through its Tree
    ''' property.
    ''' </summary>
    Private Sub RefreshTree()
        ' 1.5.1.2
        ' Refresh database schema tree
        If m_RefreshRequired = True Then
            ' Set refresh required flag so that we don't refresh the tree if the tree hasn't changed !
            m_RefreshRequired = False
            ' Create instance of form
            Dim vForm As New frmLoadDBSchema
            ' Set schema load options
            vForm.IncludeWin32FileMatch = True
            vForm.IncludeSWPackageAndWin32FoundFiles = True
            ' These flags choose which parts of the schema frmLoadDBSchema puts into the tree.
            vForm.IncludeWindowsSecurity = False
            ' Set treeview
            vForm.Tree = UltraTree1
            ' Set DB access
            vForm.db = db
            ' Run form as modal
            vForm.ShowDialog()
            ' If data refresh was stopped then close the display
            Dim vResult As DialogResult = vForm.DialogResult
            vForm.Dispose()
            If vResult = DialogResult.Cancel Then
                ' Close form
                Me.Close()
            End If
        End If
    End Sub

#End Region

#Region "  Asset table / field list methods"

    ''' <summary>
    ''' Enables Add only for nodes that carry a string Tag. ShowSelection is built for the trace
    ''' output only.
    ''' </summary>
    Private Sub UltraTree1_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles UltraTree1.AfterSelect
        ' Handle select tree node
        Dim UltraTreeNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim TreeItem As String
        Try
            UltraTreeNode = UltraTree1.ActiveNode
            TreeItem = CType(UltraTreeNode.Tag, String)
            If Not TreeItem Is Nothing Then
                ' Set add button state
                btnAdd.Enabled = True
                ' A selectable Tag has three dot-separated parts. For any other count, the handler
                ' exits after Add has already been enabled.
                Dim ShowTableField() As String = TreeItem.Split(New Char() {"."})
                Dim ShowSelection As String
                If ShowTableField.Length <> 3 Then

                    Trace.WriteLine(cMyClass & "UltraTree1_AfterSelect Bad split !, '" & TreeItem & "'")
                    Exit Sub
                End If
                ShowSelection = ShowTableField(0) & "." & ShowTableField(1)
                Trace.WriteLine(cMyClass & "UltraTree1_AfterSelect " & ShowSelection)
            Else
                ' Set add button state
                btnAdd.Enabled = False
            End If
        Catch ex As Exception
            LogError(cMyClass & "UltraTree1_AfterSelect", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a node does the same as the Add button.
    ''' </summary>
    Private Sub UltraTree1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree1.DoubleClick
        AddTableFieldToList()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddTableFieldToList()
    End Sub

    ''' <summary>
    ''' Takes the active tree node's Tag and reduces it to its first two parts. If that text is
    ''' already in the grid, the row's friendly-name cell goes into edit mode; if not, a new row is
    ''' appended and its friendly-name cell is edited. Add is disabled afterwards until another node
    ''' is selected.
    ''' </summary>
    Private Sub AddTableFieldToList()
        ' Add selected table field entry to mapped table list 
        Dim UltraTreeNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim TreeItem As String
        Dim Pos As Integer
        Try
            'Test for valid property node
            UltraTreeNode = UltraTree1.ActiveNode
            TreeItem = CType(UltraTreeNode.Tag, String)
            If Not TreeItem Is Nothing Then
                Trace.WriteLine(cMyClass & "AddTableFieldToList Tag '" & TreeItem & "'")
                ' Create table name split array
                Dim ShowTableField() As String = TreeItem.Split(New Char() {"."})
                ' Create table name()
                If ShowTableField.Length = 3 Then
                    ' For example, the Tag "A.B.C" becomes "A.B", which is the text compared
                    ' against column 0 of the grid.
                    TreeItem = ShowTableField(0) & "." & ShowTableField(1)
                Else
                    ' If the Tag does not have three parts, the whole Tag is used as the grid
                    ' text.
                    Trace.WriteLine(cMyClass & "AddTableFieldToList Tag format error")
                End If
                ' Loop thru grid to see if field already exists, set active cell
                For Pos = 0 To UltraGrid1.Rows.Count - 1
                    If UltraGrid1.Rows(Pos).Cells(0).Text = TreeItem Then
                        ' Clear selection
                        UltraGrid1.Selected.Rows.Clear()
                        ' Set active cell 
                        UltraGrid1.ActiveCell = UltraGrid1.Rows(Pos).Cells(1)
                        ' Start edit mode
                        UltraGrid1.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                        ' Exit the loop
                        Exit For
                    End If
                Next

                ' When the loop ends without Exit For, Pos equals Rows.Count. For example, with 3
                ' rows and no match, Pos is 3 and row 3 is the newly added one. After an Exit For,
                ' Pos is smaller, so this block is skipped.
                If Pos = UltraGrid1.Rows.Count Then
                    ' Value doesn't exist, add new row 
                    Dim GridRow As DataRow = m_GridDataTable.NewRow
                    ' Set row column 1 data
                    GridRow(0) = TreeItem
                    ' Add row to column
                    m_GridDataTable.Rows.Add(GridRow)
                    ' Clear selection
                    UltraGrid1.Selected.Rows.Clear()
                    ' Set active cell 
                    UltraGrid1.ActiveCell = UltraGrid1.Rows(Pos).Cells(1)
                    ' Start edit mode
                    UltraGrid1.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                End If
                ' Set Clear All button state
                SetClearButton()
            End If
            ' Clear add button state
            btnAdd.Enabled = False
        Catch ex As Exception
            LogError(cMyClass & "AddTableFieldToList", ex, False)
        End Try
    End Sub

#End Region

#Region "  Mapped table detail methods"

    ''' <summary>
    ''' m_TrackIndex is set by UltraGrid1_AfterSelectChange and is used here as the grid row
    ''' position, so a sorted grid still deletes the row selected; the bound grid then drops it.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' Remove selected table field entry from grid
        Try
            If m_TrackIndex >= 0 Then
                ' Remove row 
                CType(UltraGrid1.Rows(m_TrackIndex).ListObject, DataRowView).Delete()
                ' Disable Remove button
                btnRemove.Enabled = False
            End If
            ' Set Clear All button state
            SetClearButton()
        Catch ex As Exception
            LogError(cMyClass & "btnRemove_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' DataTable.Clear removes every row, so the grid is emptied. The database is only changed if
    ''' OK is clicked afterwards.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clear entire entry from grid
        Try
            ' Clear grid
            m_GridDataTable.Clear()
            ' Disable Remove button
            btnRemove.Enabled = False
            ' Set Clear All button state
            SetClearButton()
        Catch ex As Exception
            LogError(cMyClass & "btnClear_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the form width about one third for the tree and two thirds for the grid each time the
    ''' form is resized.
    ''' </summary>
    Private Sub frmEasyBuilder_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Handle change form size
        Dim OneThird As Double
        Dim TwoThirds As Double
        Try
            ' At the designed width of 728: OneThird is 242.67 and TwoThirds is 485.33. GroupBox1
            ' becomes 243 - 10 = 233 wide, GroupBox2 starts at 243 and is 470 wide, and the grid
            ' is 460 wide.
            OneThird = CDbl(Me.Width / 3)
            TwoThirds = CDbl((Me.Width * 2) / 3)
            ' Tree/grid group boxes
            GroupBox1.Left = 5
            GroupBox1.Width = CInt(OneThird) - 10
            UltraTree1.Left = 5
            UltraTree1.Width = CInt(OneThird) - 20
            GroupBox2.Left = CInt(OneThird)
            GroupBox2.Width = CInt(TwoThirds) - 15
            ' GroupBox1 is anchored top and bottom, so copying its Top and Height keeps both group
            ' boxes the same height.
            GroupBox2.Top = GroupBox1.Top
            GroupBox2.Height = GroupBox1.Height
            ' Remove and Clear All command buttons
            btnRemove.Left = GroupBox2.Width - btnRemove.Width * 2 - 20
            ' Places Remove and Clear next to each other against the right edge of GroupBox2, with
            ' both positions calculated from Remove's width.
            btnClear.Left = GroupBox2.Width - btnRemove.Width - 15
            ' Grid
            UltraGrid1.Width = CInt(TwoThirds) - 25
        Catch ex As Exception
            LogError(cMyClass & "frmEasyBuilder_Resize", ex, False)
        End Try
    End Sub

#End Region

#Region "  Initialization methods"

    ''' <summary>
    ''' Sets the grid and tree appearance once, from the constructor.
    ''' </summary>
    Private Sub Initialize()
        ' Initialize
        Trace.WriteLine(cMyClass & "Initialize")
        Try
            ' Setup grid attributes
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
            ' At this point the color fields still hold their default value, because no setter can
            ' have run yet.
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
            ' Disable Row selector
            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            UltraGrid1.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
            ' Clicking a column header sorts on that one column.
            UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
            UltraTree1.Override.ActiveNodeAppearance.BackColor = SystemColors.Highlight
            UltraTree1.Override.ActiveNodeAppearance.ForeColor = Color.White
        Catch ex As Exception
            LogError(cMyClass & "Initialize", ex, False)
        End Try
    End Sub

#End Region

#Region "  Grid event methods"

    ''' <summary>
    ''' Runs when the DataTable is bound. Column 0 is the table/field text and column 1 is the
    ''' friendly name.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        Try
            'DB table name
            e.Layout.Bands(0).Columns(0).Width = 200
            'Asset table name
            e.Layout.Bands(0).Columns(1).Width = 300
            ' Enable coluimn headers
            e.Layout.Bands(0).ColHeadersVisible = True
            ' Only one row selected at a time
            e.Layout.Bands(0).Override.MaxSelectedRows = 1
        Catch ex As Exception
            LogError(cMyClass & "UltraGrid1_InitializeLayout", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the table/field column selects the whole row and cancels cell activation, so that
    ''' column can't be edited. Cells in the friendly-name column activate normally. Either way, the
    ''' tree moves to the matching node.
    ''' </summary>
    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate
        ' Handle grid cell activate.
        Dim Col As Integer
        Dim Row As Integer
        Try
            Col = e.Cell.Column.Index
            Row = e.Cell.Row.Index
            Trace.WriteLine(cMyClass & "UltraGrid1_BeforeCellActivate Row " & Row.ToString() & " Col " & Col.ToString())
            If Col = 0 Then
                ' Table.field column selection, find node in tree and expand, and bold node
                ' Clear row selection
                UltraGrid1.Selected.Rows.Clear()
                ' Select row
                UltraGrid1.Rows(Row).Selected = True
                ' Cancel to disable mouse activation
                e.Cancel = True
                ' Select node
                SelectTreeNode(e.Cell.Text)
            Else
                ' Select node
                SelectTreeNode(UltraGrid1.Rows(Row).Cells(0).Text)
            End If
        Catch ex As Exception
            LogError(cMyClass & "UltraGrid1_BeforeCellActivate", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' m_TrackIndex holds the selected row's index, or -1 when no row is selected, and it drives
    ''' the Remove button. MaxSelectedRows is 1, so only Selected.Rows(0) is checked.
    ''' </summary>
    Private Sub UltraGrid1_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles UltraGrid1.AfterSelectChange
        ' Handle grid item selection
        Dim TrackIndex As Integer

        If UltraGrid1.Selected.Rows.Count > 0 Then
            TrackIndex = UltraGrid1.Selected.Rows(0).Index
            m_TrackIndex = TrackIndex
            ' Enable Remove button
            btnRemove.Enabled = True
        Else
            m_TrackIndex = -1
            ' Disable Remove button
            btnRemove.Enabled = False
        End If
        ' Set Clear All button state
        SetClearButton()
        Trace.WriteLine(cMyClass & "TrackGrid_AfterSelectChange Row " & m_TrackIndex.ToString())
    End Sub

    ''' <summary>
    ''' Looks up a grid entry in the tree. Text that does not split into exactly two parts is traced
    ''' and ignored.
    ''' </summary>
    Private Sub SelectTreeNode(ByVal TableFieldName As String)
        ' Select table / tree node 
        Trace.WriteLine(cMyClass & "SelectTreeNode '" & TableFieldName & "'")
        Dim TreeNode1 As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim TreeNode2 As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim TreeNode3 As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim TableField() As String
        Try
            ' For example, "Asset.[Serial]" splits into {"Asset", "[Serial]"}, and trimming the
            ' brackets gives "Serial". "Asset.Serial" ends up the same.
            TableField = TableFieldName.Split(New Char() {"."})
            If TableField.Length <> 2 Then
                Trace.WriteLine(cMyClass & "SelectTreeNode Bad split")
                Exit Sub
            End If
            TableField(1) = TableField(1).TrimStart(New Char() {"["})
            TableField(1) = TableField(1).TrimEnd(New Char() {"]"})
            ' Collapsing first means a search that finds nothing leaves the tree fully collapsed.
            UltraTree1.CollapseAll()
            ' Walks three nested levels. The table name is matched against the second level and
            ' the field name against its children, and the search stops at the first field match,
            ' which becomes the active node and is scrolled into view.
            For Each TreeNode1 In UltraTree1.Nodes.All
                For Each TreeNode2 In TreeNode1.Nodes.All
                    Trace.WriteLine(cMyClass & "SelectTreeNode Node '" & TreeNode2.Text & "'")
                    If TreeNode2.Text = TableField(0) Then
                        For Each TreeNode3 In TreeNode2.Nodes.All
                            Trace.WriteLine(cMyClass & "SelectTreeNode Node '" & TreeNode3.Text & "'")
                            If TreeNode3.Text = TableField(1) Then
                                UltraTree1.ActiveNode = TreeNode3
                                UltraTree1.ActiveNode.Selected = True
                                UltraTree1.ActiveNode.BringIntoView()
                                Exit Sub
                            End If
                        Next
                    End If
                Next
            Next
        Catch ex As Exception
            LogError(cMyClass & "SelectTreeNode", ex, False)
        End Try
    End Sub

#End Region

#Region "  Form activate/load/show methods"

    ''' <summary>
    ''' The tree has to be built before the mappings are loaded, and both steps use db. If the
    ''' schema load is cancelled, RefreshTree closes the form.
    ''' </summary>
    Private Sub frmTableFieldMapper_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Handle form load
        ' 1.5.1.2
        ' Refresh database schema tree if necessary
        RefreshTree()
        ' Load current mappings into grid
        LoadCurrentMappings()
    End Sub

    ''' <summary>
    ''' Enables Clear whenever the DataTable has at least one row. If m_GridDataTable is Nothing,
    ''' the exception is logged and the button keeps its state.
    ''' </summary>
    Private Sub SetClearButton()
        ' Set clear all button state
        Try
            If m_GridDataTable.Rows.Count > 0 Then
                ' Enable clear button
                btnClear.Enabled = True
            Else
                'Disable Clear All button
                btnClear.Enabled = False
            End If
        Catch ex As Exception
            LogError(cMyClass & "SetClearButton", ex, False)
        End Try
    End Sub

#End Region

#Region "  Form close methods"

    ''' <summary>
    ''' Hides the dialog without writing anything to the database.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close and exit
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Replaces the whole ctlColumnMap table with the grid contents. The designer gives btnOK the
    ''' DialogResult Cancel, so a modal caller gets Cancel from this button as well as from the
    ''' Cancel button. If saving fails, the transaction is rolled back and the dialog stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Ok all operations
        Trace.WriteLine(cMyClass & "btnOK_Click")
        Dim Pos As Integer
        Dim TmpString As String
        Dim UpdateString As String
        Try
            ' The delete and the inserts are one transaction, so a failed save keeps the old mappings
            db.BeginTransaction()
            ' Save ctlColumnMap
            ' First delete all rows
            UpdateString = "DELETE FROM ctlColumnMap"
            ' Every existing mapping is deleted before the grid rows are inserted. If a later
            ' statement throws, the loop stops at that row, and the transaction is rolled back.
            db.ExecuteNonQuery(UpdateString)

            ' Loop thru each row and create a new entry 
            Dim aTable() As String
            For Pos = 0 To UltraGrid1.Rows.Count - 1
                ' Split name
                TmpString = UltraGrid1.Rows(Pos).Cells(0).Text
                aTable = TmpString.Split(New Char() {"."})
                ' A label with no dot, or with more than one dot, is traced and skipped, so that
                ' row is not inserted again.
                If aTable.Length <> 2 Then
                    Trace.WriteLine(cMyClass & "btnOK_Click Format error '" & TmpString & "'")
                    Continue For
                End If
                ' Remove leading and trailing []
                aTable(1) = aTable(1).TrimStart(New Char() {"["})
                aTable(1) = aTable(1).TrimEnd(New Char() {"]"})
                ' Build insert statement
                UpdateString = "INSERT INTO ctlColumnMap([Table], [Column], ColumnHeading) VALUES('" & aTable(0).Replace("'", "''") & "', '" & aTable(1).Replace("'", "''") & "', '" & UltraGrid1.Rows(Pos).Cells(1).Text.Replace("'", "''") & "')"
                Trace.WriteLine(cMyClass & "btnOK_Click " & UpdateString)
                ' Single quotes in the table, column and friendly-name text are doubled, so the
                ' values can sit inside the quoted SQL literals.
                db.ExecuteNonQuery(UpdateString)
            Next
            db.Commit()
        Catch ex As Exception
            db.RollBack()
            LogError(cMyClass & "btnOK_Click", ex, False)
            ' Keep the dialog open
            DialogResult = DialogResult.None
        End Try

    End Sub

    ''' <summary>
    ''' Filters typed characters anywhere in the grid. Letters, digits and spaces pass through, and
    ''' so do Backspace (8) and Tab (9), because the method returns early for them.
    ''' </summary>
    Private Sub UltraGrid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UltraGrid1.KeyPress
        ' Restrict keys to letters, numbers, and space

        ' Trace current position in code.
        Trace.WriteLine(cMyClass & "UltraGrid1_KeyPress")
        Try
            Dim ch As Char = e.KeyChar
            Trace.WriteLine(cMyClass & "UltraGrid1_KeyPress " & AscW(ch))

            'Ignore the backspace and tab keys.
            If AscW(ch) = System.Convert.ToInt16(Keys.Back) OrElse _
               AscW(ch) = System.Convert.ToInt16(Keys.Tab) Then

                Return

            End If

            'If the key is not a letter or digit and it is not a space, ignore it.
            If Not System.Char.IsLetterOrDigit(ch) AndAlso ch <> " "c Then

                ' Marking the key handled drops it. This drops punctuation such as "." or "'", and
                ' also control characters other than Backspace and Tab, such as Enter.
                e.Handled = True

            End If

        Catch ex As Exception
            LogError(cMyClass & "UltraGrid1_KeyPress", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help file named in UserSettings. Any failure is logged, not shown.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Dispay help
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is set on the form, so F1 reaches this handler whichever control has focus.
    ''' </summary>
    Private Sub frmTableFieldMapper_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Dispay help
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmTableFieldMapper_KeyDown", ex, False)
            End Try
        End If
    End Sub

#End Region

#Region "  Forms activated event"

    ''' <summary>
    ''' The Static flag survives between calls, so only the first activation starts Timer1. Timer1
    ''' fires about 200 ms later, as set in the designer.
    ''' </summary>
    Private Sub frmTableFieldMapper_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Handle forms activated events..
        Static Activated As Boolean = True
        Try
            If Activated = True Then
                Activated = False
                Trace.WriteLine(cMyClass & "frmTableFieldMapper_Activated First time !!")
                Timer1.Enabled = True
            End If
        Catch ex As Exception
            LogError(cMyClass & "frmTableFieldMapper_Activated", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Timer1 is turned off first, so this runs only once. Growing the form by 2 pixels in each
    ''' direction raises Resize, which lays out the group boxes, tree and grid again.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' One-shot timer, started when the form is first activated
        Dim TempString As String
        Try
            Timer1.Enabled = False
            ' Reset form size to fix a problem were the contraols will not expand when the form is maximised !
            Me.Size = New System.Drawing.Size(Me.Width + 2, Me.Height + 2)
        Catch ex As Exception
            TempString = cMyClass & "Timer1_Tick"
            LogError(TempString, ex, False)
        End Try
    End Sub

#End Region
    
End Class
