Option Strict On
Option Explicit On 

Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Lets the user choose which table fields have their changes tracked, using a schema tree on the
''' left and an editable grid on the right, and writes the choices to ctlUpdates. On load it fills
''' the tree once through frmLoadDBSchema. It then copies the ctlUpdates rows into m_GridDataTable,
''' accepts them so they count as unchanged, and binds the grid to that table. Add, Remove and Clear
''' only change row states in that table, and clicking a grid row finds the matching tree node. OK
''' turns Added, ModifiedCurrent and Deleted rows into INSERT, UPDATE and DELETE statements, so
''' nothing reaches the database before then.
''' </summary>
Public Class frmChanges

    Private Const cMyClass As String = "frmChanges."

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Initialize()
    End Sub

    ''' <summary>
    ''' Row colours for the grid. Until the properties are set, both hold the default Color value,
    ''' and Initialize applies that value in the constructor.
    ''' </summary>
    Private m_MainGridColor As Color = New System.Drawing.Color
    Private m_AltGridColor As Color = New System.Drawing.Color
    ''' <summary>
    ''' The setter pushes the colour straight into the grid because Initialize has already run by
    ''' the time a caller can set it.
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

    ''' <summary>
    ''' Rebuilds m_GridDataTable from ctlUpdates and binds the grid to it. Any exception is logged
    ''' rather than raised.
    ''' </summary>
    Private Sub LoadCurrentTrackedFiles()
        '
        ' Get list of current changes tracking
        '
        Try
            Dim table As New DataTable
            db.FillDataTable("SELECT TableName, ColumnName, Description, RowID FROM ctlUpdates", table)
            '
            ' Fill the grid list
            '
            Dim row As DataRow
            Dim newRow As DataRow
            Me.m_GridDataTable = New DataTable
            Me.m_GridDataTable.Columns.Add("Table / Field", System.Type.GetType("System.String"))
            Me.m_GridDataTable.Columns.Add("Description", System.Type.GetType("System.String"))
            ' RowID is kept so btnOK_Click can update or delete the matching ctlUpdates row. It is
            ' hidden in the grid below.
            Me.m_GridDataTable.Columns.Add("RowID", System.Type.GetType("System.Int32"))
            For Each row In table.Rows
                newRow = Me.m_GridDataTable.NewRow
                ' Shows the pair as Table.[Column], so Assets and Serial become Assets.[Serial].
                ' SelectTreeNode and btnOK_Click both parse this form back.
                newRow.Item(0) = CStr(row.Item(0)) & ".[" & CStr(row.Item(1)) & "]"
                newRow.Item(1) = CStr(row.Item(2))
                newRow.Item(2) = CInt(row.Item(3))
                Me.m_GridDataTable.Rows.Add(newRow)
            Next

            ' Marks the loaded rows Unchanged so that btnOK_Click's row-state filters only see
            ' what the user adds, edits or deletes afterwards.
            Me.m_GridDataTable.AcceptChanges()
            UltraGrid1.DataSource = Me.m_GridDataTable
            ' Column 2 is RowID.
            UltraGrid1.DisplayLayout.Bands(0).Columns(2).Hidden = True

            SetClearButton()
        Catch ex As Exception
            LogError("frmChanges.LoadCurrentTrackedFiles", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the tree at most once per form instance, because m_RefreshRequired starts True and is
    ''' cleared before the load.
    ''' </summary>
    Private Sub RefreshTree()
        '
        ' Load the tree with the current PKGR schema
        '
        If Me.m_RefreshRequired Then
            Me.m_RefreshRequired = False
            Dim schema As New frmLoadDBSchema()
            schema.IncludeWindowsSecurity = False
            ' frmLoadDBSchema is handed this form's tree and connection, and fills the tree while
            ' it is shown modally.
            schema.Tree = UltraTree1
            schema.db = db
            schema.ShowDialog()
            ' Cancelling the schema load closes this dialog as well.
            Dim schemaResult As DialogResult = schema.DialogResult
            schema.Dispose()
            If schemaResult = Windows.Forms.DialogResult.Cancel Then
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Add is enabled only for nodes that carry a Tag. The Tag is expected to have three
    ''' dot-separated parts, of which the first two name the table and field.
    ''' </summary>
    Private Sub UltraTree1_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles UltraTree1.AfterSelect
        '
        ' Item selected : Enable the track button
        '
        Try
            Dim node As UltraTreeNode = UltraTree1.ActiveNode
            Dim tag As String = CStr(node.Tag)
            If tag IsNot Nothing Then
                btnAdd.Enabled = True
                '
                ' Trace output
                '
                Dim parts() As String = tag.Split(New Char() {"."c})
                If parts.Length <> 3 Then
                    Trace.WriteLine("frmChanges.UltraTree1_AfterSelect Bad split '" & tag & "'")
                Else
                    Dim tableField As String = parts(0) & "." & parts(1)
                    Trace.WriteLine("frmChanges.UltraTree1_AfterSelect " & tableField)
                End If
            Else
                btnAdd.Enabled = False
            End If
        Catch ex As Exception
            LogError("frmChanges.UltraTree1_AfterSelect", ex, False)
        End Try
    End Sub

    Private Sub UltraTree1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree1.DoubleClick
        '
        ' Add the item
        '
        AddTableFieldToList()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        '
        ' Add the item
        '
        AddTableFieldToList()
    End Sub

    ''' <summary>
    ''' Shared by double-click and Add. It reduces the active node's Tag to its first two parts. If
    ''' a grid row already has that text, it focuses that row's Description; otherwise it appends a
    ''' new row and focuses its Description.
    ''' </summary>
    Private Sub AddTableFieldToList()
        '
        ' Get the tag
        '
        Try
            Dim node As UltraTreeNode = UltraTree1.ActiveNode
            Dim tag As String = CStr(node.Tag)
            If tag IsNot Nothing Then
                '
                ' Remove the column name
                '
                System.Diagnostics.Trace.WriteLine("frmChanges.AddTableFieldToList Tag '" & tag & "'")
                Dim parts() As String = tag.Split(New Char() {"."c})
                ' A Tag of A.B.C becomes A.B. Any other number of parts keeps the whole Tag.
                If parts.Length = 3 Then
                    tag = parts(0) & "." & parts(1)
                Else
                    Trace.WriteLine("frmChanges.AddTableFieldToList Tag format error")
                End If
                '
                ' Is it already in the list
                '
                Dim ii As Integer
                ' This is an exact text compare against column 0, so a match needs the Tag in the
                ' same form the grid shows.
                For ii = 0 To UltraGrid1.Rows.Count - 1
                    If UltraGrid1.Rows(ii).Cells(0).Text = tag Then
                        Me.UltraGrid1.Selected.Rows.Clear()
                        Me.UltraGrid1.ActiveCell = UltraGrid1.Rows(ii).Cells(1)
                        UltraGrid1.PerformAction(UltraGridAction.EnterEditModeAndDropdown)
                        ' Exit For leaves ii at the matching row, so the check below sees
                        ' Rows.Count only when nothing matched.
                        Exit For
                    End If
                Next
                If ii = UltraGrid1.Rows.Count Then
                    ' The new row has no Description and no RowID. btnOK_Click inserts it only if
                    ' a Description is typed.
                    Dim row As DataRow = Me.m_GridDataTable.NewRow
                    row.Item(0) = tag
                    Me.m_GridDataTable.Rows.Add(row)
                    Me.UltraGrid1.Selected.Rows.Clear()
                    ' The appended row is expected at index ii, which is the old row count.
                    Me.UltraGrid1.ActiveCell = UltraGrid1.Rows(ii).Cells(1)
                    UltraGrid1.PerformAction(UltraGridAction.EnterEditModeAndDropdown)
                End If
                SetClearButton()
            End If
            ' Add is disabled after every attempt until the tree selection changes again.
            btnAdd.Enabled = False
        Catch ex As Exception
            LogError("frmChanges.AddTableFieldToList", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the row last recorded by UltraGrid1_AfterSelectChange.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        '
        ' Remove the selected item
        '
        Try
            If m_TrackIndex >= 0 Then
                ' ListObject is the bound DataRowView, so the delete goes through the table and
                ' its row state is tracked.
                Dim view As DataRowView = TryCast(UltraGrid1.Rows(m_TrackIndex).ListObject, DataRowView)
                If view IsNot Nothing Then
                    ' A loaded row becomes Deleted and keeps its original RowID for btnOK_Click. A
                    ' row added in this session is dropped outright, so no DELETE is sent for it.
                    view.Row.Delete()
                End If
                btnRemove.Enabled = False
            End If
            SetClearButton()
        Catch ex As Exception
            LogError("frmChanges.btnRemove_Click", ex, False)
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        '
        ' Clear all items
        '
        Try
            ' Select returns a separate array of rows that are not deleted. Deleting while looping
            ' therefore doesn't change the collection being enumerated, and rows already deleted
            ' are skipped.
            Dim rows() As DataRow = Me.m_GridDataTable.Select(Nothing, Nothing, DataViewRowState.CurrentRows)
            Dim row As DataRow
            For Each row In rows
                row.Delete()
            Next
            btnRemove.Enabled = False
            SetClearButton()
        Catch ex As Exception
            LogError("frmChanges.btnClear_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Gives a third of the width to the tree group and two thirds to the grid group. At Width 728,
    ''' width is 242.67, which rounds to 243, so GroupBox1 is 233 wide and the tree 223. GroupBox2
    ''' starts at 243 and is 485 − 15 = 470 wide, and the grid is 460 wide.
    ''' </summary>
    Private Sub frmChanges_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '
        ' Size the form
        '
        Try
            Dim width As Double = CDbl(Me.Width) / 3
            Dim width2 As Double = (CDbl(Me.Width * 2)) / 3
            '
            GroupBox1.Left = 5
            GroupBox1.Width = CInt(width) - 10
            UltraTree1.Left = 5
            UltraTree1.Width = CInt(width) - 20

            GroupBox2.Left = CInt(width)
            GroupBox2.Width = CInt(width2) - 15
            GroupBox2.Top = GroupBox1.Top
            GroupBox2.Height = GroupBox1.Height
            '
            btnRemove.Left = GroupBox2.Width - (btnRemove.Width * 2) - 20
            btnClear.Left = GroupBox2.Width - btnRemove.Width - 15
            '
            UltraGrid1.Width = CInt(width2) - 25
        Catch ex As Exception
            LogError("frmChanges.frmChanges_Resize", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs from the constructor, before Load, so the grid and tree styling is in place before any
    ''' data is bound.
    ''' </summary>
    Private Sub Initialize()
        Trace.WriteLine("frmChanges.Initialize")
        Try
            '
            ' Set the grid colors
            ' 
            UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainGridColor
            UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltGridColor
            '
            ' No row selectors
            '
            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            '
            ' Remove scroll tips
            '
            UltraGrid1.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
            UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
            '
            ' Change appearances so select highlight is like PKGR
            '
            UltraTree1.Override.ActiveNodeAppearance.BackColor = SystemColors.Highlight
            UltraTree1.Override.ActiveNodeAppearance.ForeColor = Color.White
        Catch ex As Exception
            LogError("frmChanges.Initialize", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' MaxSelectedRows 1 makes Selected.Rows(0) in UltraGrid1_AfterSelectChange the only selected
    ''' row.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        '
        ' Initialize layout of the grid
        '
        Try
            Dim width As Integer = 250
            e.Layout.Bands(0).Columns(0).Width = width
            e.Layout.Bands(0).Columns(1).Width = 300
            e.Layout.Bands(0).ColHeadersVisible = True
            e.Layout.Bands(0).Override.MaxSelectedRows = 1
        Catch ex As Exception
            LogError("frmChanges.UltraGrid1_InitializeLayout", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking column 0 cancels the activation, selects the whole row instead and shows its tree
    ''' node, which keeps the Table.[Field] text out of edit mode. Activating any other cell, such
    ''' as Description, is allowed and also syncs the tree, including when AddTableFieldToList sets
    ''' ActiveCell.
    ''' </summary>
    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate
        Try
            Dim col As Integer = e.Cell.Column.Index
            Dim row As Integer = e.Cell.Row.Index
            Trace.WriteLine("frmChanges.UltraGrid1_BeforeCellActivate Row " _
             & CStr(row) & " Col " & CStr(col))
            If col = 0 Then
                Me.UltraGrid1.Selected.Rows.Clear()
                Me.UltraGrid1.Rows(row).Selected = True
                e.Cancel = True
                SelectTreeNode(e.Cell.Text)
            Else
                SelectTreeNode(UltraGrid1.Rows(row).Cells(0).Text)
            End If
        Catch ex As Exception
            LogError("frmChanges.UltraGrid1_BeforeCellActivate", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' m_TrackIndex is -1 whenever no row is selected, and btnRemove_Click checks for that before
    ''' deleting.
    ''' </summary>
    Private Sub UltraGrid1_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles UltraGrid1.AfterSelectChange
        '
        ' Track selected item
        '
        If UltraGrid1.Selected.Rows.Count > 0 Then
            Dim newSelIdx As Integer = UltraGrid1.Selected.Rows(0).Index
            Me.m_TrackIndex = newSelIdx
            btnRemove.Enabled = True
        Else
            Me.m_TrackIndex = -1
            btnRemove.Enabled = False
        End If
        SetClearButton()
        Trace.WriteLine("frmChanges.TrackGrid_AfterSelectChange Row " _
         & CStr(m_TrackIndex))
    End Sub

    ''' <summary>
    ''' Expects Table.[Field]; with any other number of dots it only writes a trace. The tree is
    ''' searched three levels deep, with the table name matched at the second level and the field at
    ''' the third. The first match is activated and scrolled into view.
    ''' </summary>
    Private Sub SelectTreeNode(ByVal TableFieldName As String)
        '
        ' Locate the tree item
        '
        Trace.WriteLine("frmChanges.SelectTreeNode '" & TableFieldName & "'")
        Try
            '
            ' Get Table and Field from Table.[Field]
            '
            Dim parts() As String = TableFieldName.Split(New Char() {"."c})
            If parts.Length <> 2 Then
                Trace.WriteLine("frmChanges.SelectTreeNode Bad split")
            Else
                ' Assets.[Serial] splits into Assets and [Serial], and the trims reduce the second
                ' part to Serial.
                parts(1) = parts(1).TrimStart(New Char() {"["c})
                parts(1) = parts(1).TrimEnd(New Char() {"]"c})

                ' Collapsing first means branches opened by earlier searches don't stay open.
                Me.UltraTree1.CollapseAll()
                Dim tableNode, fieldNode As UltraTreeNode
                For Each tableNode In Me.UltraTree1.Nodes.All
                    For Each fieldNode In tableNode.Nodes.All
                        Trace.WriteLine("frmChanges.SelectTreeNode Node '" & fieldNode.Text & "'")
                        If fieldNode.Text = parts(0) Then
                            Dim itemNode As UltraTreeNode
                            For Each itemNode In fieldNode.Nodes.All
                                Trace.WriteLine("frmChanges.SelectTreeNode Node '" & itemNode.Text & "'")
                                If itemNode.Text = parts(1) Then
                                    UltraTree1.ActiveNode = itemNode
                                    UltraTree1.ActiveNode.Selected = True
                                    UltraTree1.ActiveNode.BringIntoView()
                                    Exit Sub
                                End If
                            Next
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            LogError("frmChanges.SelectTreeNode", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' The tree is filled before the grid. The checkbox is read from UserSettings so that
    ''' btnOK_Click can write it back.
    ''' </summary>
    Private Sub frmChanges_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("frmChanges.frmChanges_Load")
        '
        ' Set options
        '
        chkFileMatchChanges.Checked = UserSettings.TrackAssetFileMatchChanges
        '
        ' Load the tree with PKGR items
        '
        RefreshTree()

        '
        ' Add existing item to grid
        '
        LoadCurrentTrackedFiles()
    End Sub

    ''' <summary>
    ''' Rows.Count also counts loaded rows marked Deleted, because they stay in the table until
    ''' changes are accepted.
    ''' </summary>
    Private Sub SetClearButton()
        '
        ' Clear button enabled if has items in it
        '
        Try
            If Me.m_GridDataTable.Rows.Count > 0 Then
                btnClear.Enabled = True
            Else
                btnClear.Enabled = False
            End If
        Catch ex As Exception
            LogError("frmChanges.SetClearButton", ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' Must be set by the caller before the form loads, because RefreshTree and
    ''' LoadCurrentTrackedFiles both use it.
    ''' </summary>
    Public db As DBAccess
    ''' <summary>
    ''' Index of the selected grid row, or -1 when none is selected.
    ''' </summary>
    Private m_TrackIndex As Integer = -1
    Private m_RefreshThread As System.Threading.Thread
    ''' <summary>
    ''' True until the tree has been loaded once.
    ''' </summary>
    Private m_RefreshRequired As Boolean = True
    ''' <summary>
    ''' Source of the grid. Its row states are the only record of unsaved edits.
    ''' </summary>
    Private m_GridDataTable As DataTable

    ''' <summary>
    ''' Hides the form instead of closing it. Nothing is written to ctlUpdates, because only
    ''' btnOK_Click saves.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmChanges.btnCancel_Click")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Writes the checkbox setting, then replays the grid table's row states as SQL against
    ''' ctlUpdates. Added rows are inserted, ModifiedCurrent rows are updated by RowID and Deleted
    ''' rows are deleted by RowID. Rows with an empty Description are neither inserted nor updated.
    ''' One errorCount spans all three loops: each failed statement is traced and skipped, and the
    ''' eleventh failure is rethrown to the outer handler, which logs it and stops the remaining
    ''' statements.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine("frmChanges.btnOK_Click")
        Try
            '
            ' Add - Insert, Delete - Remove, Change - Update
            '
            UserSettings.TrackAssetFileMatchChanges = chkFileMatchChanges.Checked

            Dim rowsAdded() As DataRow = m_GridDataTable.Select(Nothing, Nothing, DataViewRowState.Added)
            Dim rowsDeleted() As DataRow = m_GridDataTable.Select(Nothing, Nothing, DataViewRowState.Deleted)
            ' ModifiedCurrent holds only loaded rows, because editing a row added in this session
            ' leaves it in the Added state. Every row here therefore has a RowID.
            Dim rowsUpdated() As DataRow = m_GridDataTable.Select(Nothing, Nothing, DataViewRowState.ModifiedCurrent)

            Dim errorCount As Integer = 0
            Dim row As DataRow
            '
            ' Apply inserts
            '
            Dim sql As String
            Dim colPos As Integer
            Dim tableName, field, columnName, Description As String
            For Each row In rowsAdded
                If row.IsNull(1) Then
                    Description = ""
                Else
                    Description = CStr(row.Item(1))
                End If
                If Description.Length > 0 Then
                    '
                    ' Do insert if there is a description
                    '
                    If row.IsNull(0) Then
                        field = ""
                    Else
                        field = CStr(row.Item(0))
                    End If
                    ' Splits at the first dot, so Assets.[Serial] gives the table Assets and, once
                    ' the brackets are trimmed, the column Serial. A value with no dot is skipped.
                    colPos = field.IndexOf("."c)
                    If colPos >= 0 Then
                        tableName = field.Substring(0, colPos)
                        columnName = field.Substring(colPos + 1).TrimStart(New Char() {"["c}).TrimEnd(New Char() {"]"c})
                        '
                        ' Sql insert
                        '
                        sql = "INSERT INTO ctlUpdates (TableName, ColumnName, Description) VALUES ('" _
                              & tableName.Replace("'", "''") & "','" & columnName.Replace("'", "''") & "','" & Description.Replace("'", "''") & "')"
                        Try
                            db.ExecuteNonQuery(sql)
                        Catch ex As Exception
                            Trace.WriteLine("frmChanges.btnOK_Click sql -> " & sql)
                            Trace.WriteLine("frmChanges.btnOK_Click Err " & ex.Message)
                            errorCount += 1
                            If errorCount > 10 Then
                                Throw
                            End If
                        End Try
                    End If
                End If
            Next
            '
            ' Apply updates
            '
            Dim rowID As Integer
            For Each row In rowsUpdated
                rowID = CInt(row.Item(2))
                If row.IsNull(1) Then
                    Description = ""
                Else
                    Description = CStr(row.Item(1))
                End If
                If Description.Length > 0 Then
                    '
                    ' Sql update
                    '
                    sql = "UPDATE ctlUpdates SET Description = '" & _
                     Description.Replace("'", "''") & "'" & _
                     " WHERE RowID = " & CStr(rowID)
                    Try
                        db.ExecuteNonQuery(sql)
                    Catch ex As Exception
                        Trace.WriteLine("frmChanges.btnOK_Click sql -> " & sql)
                        Trace.WriteLine("frmChanges.btnOK_Click Err " & ex.Message)
                        errorCount += 1
                        If errorCount > 10 Then
                            Throw
                        End If
                    End Try
                End If
            Next
            '
            ' Apply removes
            '
            For Each row In rowsDeleted
                ' A deleted row's current values can't be read, so RowID is taken from the
                ' original version.
                rowID = CInt(row.Item(2, DataRowVersion.Original))
                sql = "DELETE FROM ctlUpdates WHERE RowID = " & CStr(rowID)
                Try
                    db.ExecuteNonQuery(sql)
                Catch ex As Exception
                    Trace.WriteLine("frmChanges.btnOK_Click sql -> " & sql)
                    Trace.WriteLine("frmChanges.btnOK_Click Err " & ex.Message)
                    errorCount += 1
                    If errorCount > 10 Then
                        Throw
                    End If
                End Try
            Next
            If errorCount > 0 Then
                MessageBox.Show(Me, CStr(errorCount) & " change(s) could not be saved.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            LogError("frmChanges.btnOK_Click", ex, False)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine("frmChanges.btnHelp_Click")
        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            LogError("frmChanges.btnHelp_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fires for F1 anywhere on the form because KeyPreview is on.
    ''' </summary>
    Private Sub frmChanges_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError("frmChanges.frmChanges_KeyDown", ex, False)
            End Try
        End If
    End Sub

    Private Sub frmChanges_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        '
        ' Always called and called after first display
        '
        Static first As Boolean = True
        Try
            If first Then
                first = False
                Trace.WriteLine("frmChanges.frmChanges_Activated First time !!")
                ' The 200 ms timer lets the form finish showing before it is resized.
                Timer1.Enabled = True
            End If
        Catch ex As Exception
            LogError("frmChanges.frmChanges_Activated", ex, False)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '
        ' Set the form size
        '
        Try
            Timer1.Enabled = False
            ' Growing the form by 2 pixels raises Resize, so frmChanges_Resize lays out the
            ' controls for the displayed size. The timer is stopped first so that this happens
            ' only once.
            Me.Size = New System.Drawing.Size(Me.Width + 2, Me.Height + 2)
        Catch ex As Exception
            LogError("frmChanges.Timer1_Tick", ex, False)
        End Try
    End Sub
End Class
