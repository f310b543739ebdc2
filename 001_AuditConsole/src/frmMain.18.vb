Option Strict On
Option Explicit On 

Imports System.Data.SqlClient
Imports System.IO
Imports CommonRoutines
Imports Microsoft.Win32

Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Enums "
#End Region  'Enums

    ''' <summary>
    ''' Runs a report script (##TITLE#, ##SQL#, ##ONETABLE#, ... markers, or bare SQL) through
    ''' Utils.CreateReport into m_CurrentDS, m_CurrentReport, m_Queries and m_Operations. User SQL
    ''' (UserQuery) selects the Easy builder node first, so ID_ReQuery runs m_CurrentReport again.
    ''' With ShowGrid the HTML is also written to m_tmpHTMLFile and GridOrHtml shows the grid or the
    ''' page; without it only the data is loaded and the view is left to the caller. Returns "" on
    ''' success, otherwise the error text.
    ''' </summary>
    Public Function RunQuery(ByVal Script As String, ByVal UserQuery As Boolean, ByVal ShowGrid As Boolean) As String
        Trace.WriteLine(cMyClass & "RunQuery UserQuery " & UserQuery.ToString & " ShowGrid " & ShowGrid.ToString)

        Dim ValidReport As Boolean = False
        Dim HTMLFile As String = Nothing
        Dim Result As String = ""

        Try
            If UserQuery Then
                ' The selection is only moved; m_IgnoreSelect stops TreeSelect from running the
                ' easy builder's own query over this one.
                m_IgnoreSelect = True
                UltraTree1.ActiveNode = nNodeEasyBuilder
                nNodeEasyBuilder.Selected = True
                m_IgnoreSelect = False
            End If

            ' Report results are read only, whatever table was edited before.
            m_RowEdit = RowEditMode.NoEdit

            ' A Nothing HTML file makes CreateReport fill the dataset only.
            If ShowGrid Then
                HTMLFile = m_tmpHTMLFile
            End If

            ' No assembly: the script is in the string.
            If Not Utils.CreateReport(Nothing, _
                                      UserSettings.UserBase, _
                                      m_db, _
                                      Script, _
                                      HTMLFile, _
                                      Nothing, _
                                      ValidReport, _
                                      m_dtGridColumnMap, _
                                      True, _
                                      m_CurrentReport, _
                                      m_CurrentDS, _
                                      m_Queries, _
                                      m_Operations) Then
                If ValidReport Then
                    Result = "The query failed to run"
                Else
                    Result = "The query could not be read"
                End If
                Trace.WriteLine(cMyClass & "RunQuery " & Result)
                Exit Try
            End If

            If ShowGrid Then
                UltraGrid1.DisplayLayout.Appearance.ImageBackground = Nothing
                lblContextMessage.Visible = False
                ' The node is not checked again, as the report for it is the one just run.
                GridOrHtml(False)
            End If

        Catch ex As Exception
            Utils.LogError(cMyClass & "RunQuery", ex, False)
            Result = ex.Message
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Rebuilds the display for the current report. Tree nodes of category A, W or G, and M nodes
    ''' for GeneralEquipmentRecords, go to their own loaders and return early. Otherwise the HTML
    ''' button chooses the browser. On the grid path, a one-table result picks its layout from the
    ''' row count: 0 rows gives an empty card, 1 row a card, and more rows a numbered list. Several
    ''' tables are nested under one parent row.
    ''' </summary>
    Private Sub GridOrHtml(ByVal CheckActiveNode As Boolean)

        Dim thisBtn As StateButtonTool
        Dim szCategory As String
        Dim RowsToDetermineView As Integer
        Dim NewcardViewDT As DataTable
        Dim svCardViewDT As DataTable

        Try

            'bug 1250 hack
            UltraGrid1.DataSource = New DataTable()
            ' DoEvents lets the form process pending messages, so the cleared grid is painted
            ' before the slower work below.
            Application.DoEvents()

            m_InCardView = False
            If m_CurrentDS Is Nothing Then Exit Sub
            If m_CurrentDS.Tables.Count = 0 Then Exit Sub

            ' GetActiveNodeInfo splits the node tag into category and reference; for example,
            ' "MGeneralEquipmentRecords" gives "M" and "GeneralEquipmentRecords". Other M
            ' references and unknown categories fall through to the normal display of m_CurrentDS.
            If CheckActiveNode Then
                Dim szRef As String
                If Not UltraTree1.ActiveNode Is Nothing Then

                    szRef = Nothing
                    szCategory = GetActiveNodeInfo(szRef, Nothing)
                    If Not szCategory Is Nothing Then

                        Trace.WriteLine("frmMain.GridOrHtml Category " & szCategory & " Tag " & szRef)
                        Select Case szCategory
                            Case "A"
                                'Computers or Users or <other db.table>
                                LoadGrid(szRef)
                                Exit Sub

                            Case "W"
                                LoadGridWindowsSecurityCenter(szRef)
                                Exit Sub

                            Case "G"
                                'General equipment list
                                LoadGridGenEquip(szRef)
                                Exit Sub

                            Case "M"
                                If szRef = "GeneralEquipmentRecords" Then
                                    GeneralEquipment()
                                    Exit Sub
                                End If


                        End Select
                    End If
                End If

            End If

            ' The HTML view wins over any grid layout: the grid is hidden, the browser is shown
            ' and the method returns before any row-edit settings are applied.
            thisBtn = DirectCast(UltraToolbarsManager1.Tools("ID_HtmlView"), StateButtonTool)

            If thisBtn.Checked Then
                UltraGrid1.Visible = False
                Me.AxWebBrowser1.Navigate(m_tmpHTMLFile)
                Me.AxWebBrowser1.Visible = True
                Me.AxWebBrowser1.Width = 1000
                Me.ReportReadyToPrint = True
                Exit Sub
            End If              'Html view

            ' Reset drops the previous report's layout, including colours, sort and add row.
            ' Updates then stay off unless the edit mode below turns them on.
            UltraGrid1.DisplayLayout.Reset()
            UltraGrid1.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False

            ' A value of -1 means more than one table and always leads to Case Else. With one
            ' table the value is the row count; for example, 5 rows give a numbered list.
            RowsToDetermineView = -1
            If m_CurrentDS.Tables.Count = 1 Then RowsToDetermineView = m_CurrentDS.Tables(0).Rows.Count

            Trace.WriteLine("frmMain.GridOrHtml Edit mode -> " & m_RowEdit.ToString)

            Select Case m_RowEdit

                Case RowEditMode.AddUpdateGenEquipSingleRow
                    UltraGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop
                    UltraGrid1.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True
                    ' Forcing 2 keeps a single-row equipment edit out of both card branches. It is
                    ' shown as a list with the add row on top, even when the query returned 0 or 1
                    ' rows.
                    RowsToDetermineView = 2

                Case RowEditMode.UpdateGenEquipMultiRow, _
                     RowEditMode.UpdateAdmin, _
                     RowEditMode.UpdateUserDefined
                    UltraGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.No
                    UltraGrid1.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True

                Case RowEditMode.NoEdit
                    'Leave as is

                Case Else
                    ' Unknown modes are only traced, and the grid keeps the read-only settings set
                    ' above.
                    Trace.WriteLine("frmMain.GridOrHtml Unknown RowEdit format. " & m_RowEdit.ToString)
            End Select

            Select Case RowsToDetermineView

                ' With no rows, a blank row is added so the card has one record to show. If
                ' CreateCardView returns Nothing, that one-row table is bound unchanged.
                Case 0
                    'Add row to dataset
                    m_CurrentDS.Tables(0).Rows.Add(m_CurrentDS.Tables(0).NewRow)

                    NewcardViewDT = Utils.CreateCardView(m_CurrentReport, m_CurrentDS.Tables(0), m_dtGridColumnMap, m_CardViewRealNames)
                    m_InCardView = True
                    If Not NewcardViewDT Is Nothing Then
                        m_CurrentDS.Tables.RemoveAt(0)
                        m_CurrentDS.Tables.Add(NewcardViewDT)
                    End If
                    ' Row selectors are hidden, and header clicks select rather than sort, so the
                    ' card's row order stays as built. Column 0 gets the default back colour so it
                    ' stands apart from the striped rows.
                    UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
                    UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select
                    UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainColor
                    UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltColor
                    UltraGrid1.DataSource = m_CurrentDS

                    UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.BackColor = DefaultBackColor

                Case 1
                    'decrypt
                    Utils.DecryptFields(m_CurrentDS.Tables(0))

                    ' Only this branch and Case Else call DecryptFields. The empty card above
                    ' skips it because its added row holds no values.
                    svCardViewDT = Utils.CreateCardView(m_CurrentReport, m_CurrentDS.Tables(0), m_dtGridColumnMap, m_CardViewRealNames)
                    m_InCardView = True

                    If Not svCardViewDT Is Nothing Then
                        m_CurrentDS.Tables.RemoveAt(0)
                        m_CurrentDS.Tables.Add(svCardViewDT)
                    End If
                    UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
                    UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select
                    UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainColor
                    UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltColor
                    UltraGrid1.DataSource = m_CurrentDS

                    UltraGrid1.DisplayLayout.Bands(0).Columns(0).CellAppearance.BackColor = DefaultBackColor

                Case Else

                    ' DecryptFields is given only the first table. A single table gets a
                    ' row-number column and multi-column sorting. Several tables are linked under
                    ' one parent row by AddRelationsToTables and fully expanded, with header
                    ' clicks limited to selection.
                    Utils.DecryptFields(m_CurrentDS.Tables(0))

                    UltraGrid1.DisplayLayout.Override.RowAppearance.BackColor = m_MainColor
                    UltraGrid1.DisplayLayout.Override.RowAlternateAppearance.BackColor = m_AltColor

                    If m_CurrentDS.Tables.Count = 1 Then
                        UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti
                        UltraGrid1.DataSource = AddRowNumColToTables(m_CurrentDS)
                    Else
                        UltraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select
                        UltraGrid1.DataSource = AddRelationsToTables(m_CurrentDS)
                        UltraGrid1.Rows.ExpandAll(True)
                    End If

            End Select
            ' Every grid branch reaches this point, so the browser is always hidden whenever the
            ' grid is shown.
            Me.AxWebBrowser1.Visible = False
            UltraGrid1.Visible = True
        Catch ex As Exception
            ' Errors are logged and swallowed. The grid keeps whatever source it had at that
            ' moment, possibly the empty table bound at the start.
            Utils.LogError("frmMain.GridOrHtml", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a new data set in which each table begins with an Int32 column named row###. The
    ''' empty tables are created first, then filled by Merge, which appends the source columns after
    ''' row###; that is why dataRow(0) is the number column. On error, the partly built data set is
    ''' still returned.
    ''' </summary>
    Private Function AddRowNumColToTables(ByRef SrcDataSet As DataSet) As DataSet

        Dim dataTempTable As DataTable
        Dim dataRow As DataRow
        Dim RowNum As Integer

        Dim DestDataSet As New DataSet

        Try

            'create empty structure with appended column
            For Each dt As DataTable In SrcDataSet.Tables
                dataTempTable = New DataTable(dt.TableName)
                dataTempTable.Columns.Add("row###", Type.GetType("System.Int32"))
                DestDataSet.Tables.Add(dataTempTable)
            Next

            ' Merge matches tables by name, so each source table's rows land in the table of the
            ' same name created above.
            DestDataSet.Merge(SrcDataSet, False, MissingSchemaAction.Add)

            'set RowNum column
            For Each dt As DataTable In DestDataSet.Tables
                RowNum = 1
                For Each dataRow In dt.Rows
                    ' Rows are numbered after the merge, so three rows get 1, 2 and 3.
                    ' UltraGrid1_AfterSortChange rewrites column 0 the same way after a sort.
                    dataRow(0) = RowNum
                    RowNum += 1
                Next
            Next

        Catch ex As Exception
            Utils.LogError("frmMain.AddRowNumColToTables", ex, False)
        End Try

        Return DestDataSet

    End Function

    ''' <summary>
    ''' Copies the first table whole, then appends the rows of every later table by column position,
    ''' not by name: column j of a later row goes into column j of the first table. A value that
    ''' cannot be stored is traced and left empty, for example a type that does not convert or an
    ''' index past the first table's columns. The rest of that row is still added. Returns Nothing
    ''' on failure.
    ''' </summary>
    Private Function ConvertToOneTable(ByRef SrcDataSet As DataSet) As DataSet

        Dim candidateDR As DataRow
        Dim DestDS As New DataSet
        Dim DestDR As DataRow
        Dim i As Integer
        Dim j As Integer

        Dim DestDataSet As DataSet = Nothing
        Try

            ' With no tables, Exit Try leaves DestDataSet as Nothing, so the caller gets Nothing
            ' rather than an empty data set.
            If SrcDataSet.Tables.Count = 0 Then Exit Try

            'Copy schema and data for first table
            DestDS.Tables.Add(SrcDataSet.Tables(0).Copy)
            For i = 1 To SrcDataSet.Tables.Count - 1
                For Each candidateDR In SrcDataSet.Tables(i).Rows
                    DestDR = DestDS.Tables(0).NewRow()
                    For j = 0 To SrcDataSet.Tables(i).Columns.Count - 1
                        Try
                            DestDR(j) = candidateDR(j)
                        Catch ex As Exception
                            Trace.WriteLine("frmMain.ConvertToOneTable Add row Err " & ex.Message)
                        End Try
                    Next
                    DestDS.Tables(0).Rows.Add(DestDR)
                Next candidateDR

            Next i

            DestDataSet = DestDS

        Catch ex As Exception
            Utils.LogError("frmMain.ConvertToOneTable", ex, False)
        End Try

        Return DestDataSet

    End Function

    ''' <summary>
    ''' Puts every result table under one parent row so the grid shows them as child bands of a
    ''' single tree. The parent table "Grid Report" holds one row with HiddenCol 0. Every copied
    ''' table gets HiddenCol 0 on all its rows, so relation Rn links each row to that one parent. A
    ''' report containing ##ONETABLE# is flattened by ConvertToOneTable instead.
    ''' </summary>
    Private Function AddRelationsToTables(ByRef SrcDataSet As DataSet) As DataSet

        Dim DataSetDT As DataTable
        Dim MasterTableDT As DataTable
        Dim DataSetDR As DataRow

        Dim DestDataSet As New DataSet

        Try

            If Not m_CurrentReport Is Nothing Then
                If m_CurrentReport.IndexOf("##ONETABLE#") >= 0 Then
                    DestDataSet = ConvertToOneTable(SrcDataSet)
                    Exit Try
                End If
            End If

            DataSetDR = Nothing
            
            ''''''''''''Generate relationship (parent table) table''''''''''
            MasterTableDT = New DataTable("Grid Report")
            MasterTableDT.Columns.Add("HiddenCol", Type.GetType("System.Int32"))

            ' The report text is read line by line. The line right after the first line starting
            ' with ##CAPTION# becomes the parent row's Caption column; without that marker, the
            ' parent row has HiddenCol only.
            If Not m_CurrentReport Is Nothing Then
                Dim sr As New System.IO.StreamReader(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(m_CurrentReport)), System.Text.Encoding.UTF8)

                Dim CaptionFound As Boolean = False
                Dim [cstr] As String
                Do
                    [cstr] = sr.ReadLine()
                    If [cstr] Is Nothing Then Exit Do
                    If CaptionFound Then
                        MasterTableDT.Columns.Add("Caption", Type.GetType("System.String"))

                        DataSetDR = MasterTableDT.NewRow()
                        DataSetDR(0) = 0
                        DataSetDR(1) = [cstr]

                        Exit Do

                    Else
                        If [cstr].StartsWith("##CAPTION#") Then CaptionFound = True
                    End If
                Loop

                If DataSetDR Is Nothing Then
                    DataSetDR = MasterTableDT.NewRow()
                    DataSetDR(0) = 0

                End If

            Else
                DataSetDR = MasterTableDT.NewRow()
                DataSetDR(0) = 0
            End If

            MasterTableDT.Rows.Add(DataSetDR)

            DestDataSet.Tables.Add(MasterTableDT)

            ''''''''''''Add relationship data''''''''''
            Dim i As Integer = 0
            For Each DataSetDT In SrcDataSet.Tables

                ' Each table is copied so m_CurrentDS keeps its own tables. The copy must be added
                ' to DestDataSet before the relation is created, because both related columns must
                ' belong to the same data set.
                Dim SrcTableDT As DataTable = DataSetDT.Copy()
                SrcTableDT.Columns.Add("HiddenCol", Type.GetType("System.Int32"))
                DestDataSet.Tables.Add(SrcTableDT)

                For Each DataSetDR In SrcTableDT.Rows
                    DataSetDR.Item("HiddenCol") = 0
                Next

                DestDataSet.Relations.Add("R" & i, DestDataSet.Tables("Grid Report").Columns("HiddenCol"), DestDataSet.Tables(DataSetDT.TableName).Columns("HiddenCol"))
                i += 1
            Next

        Catch ex As Exception
            Utils.LogError("frmMain.AddRelationsToTables", ex, False)
        End Try

        Return DestDataSet

    End Function

    'The relationship column is not kept this will fix it
    Private Sub UltraGrid1_AfterSortChange(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles UltraGrid1.AfterSortChange
        Dim i As Integer
        Dim CurrentTable As String

        Try

            ' With no active node, the exception is caught and only traced. Any grid other than
            ' GeneralEquipmentRecords has column 0 renumbered 1 to n in the new display order;
            ' after any sort, the top row reads 1 again. UpdateData then commits the new values to
            ' the bound source.
            CurrentTable = Me.UltraTree1.ActiveNode.Tag.ToString().Substring(1)
            If CurrentTable = "GeneralEquipmentRecords" Then Exit Sub

            For i = 0 To Me.UltraGrid1.Rows.Count - 1
                Me.UltraGrid1.Rows(i).Cells(0).Value = i + 1
            Next
            Me.UltraGrid1.UpdateData()

        Catch ex As Exception
            Trace.WriteLine("Err " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Acts only when the options dialog closed with OK, so the dialog must already have been shown
    ''' and closed. The colour scheme is reloaded and both colours are sent to the inventory update
    ''' form. The grid picks them up the next time GridOrHtml binds it. If the scan method changed
    ''' and the user answers Yes, ID_ScanNetwork is run through Cmds.
    ''' </summary>
    Private Sub HasOptionsChanged(ByRef OptionsForm As frmOptions)

        Try
            Trace.WriteLine("frmMain.HasOptionsChanged")

            If OptionsForm.DialogResult = DialogResult.OK Then

                LoadColorScheme()
                m_frmInventoryUpdate.MainGridColor = m_MainColor
                m_frmInventoryUpdate.AltGridColor = m_AltColor

                If OptionsForm.ScanNetworkChanged Then
                    Dim fyesno As New frmYesNo
                    fyesno.Message = "Network scanning method has changed! Rescan now?"
                    fyesno.ShowDialog(Me)
                    Dim rescan As Boolean = (fyesno.DialogResult = DialogResult.Yes)
                    fyesno.Dispose()
                    If rescan Then
                        Cmds("ID_ScanNetwork")
                    End If
                End If

            End If

        Catch ex As Exception
            Utils.LogError("frmMain.HasOptionsChanged", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Builds tab-separated text from the selected rows: each cell followed by a tab, and each row
    ''' ended by a newline. String, Decimal, Integer, Short and Double values are written with
    ''' ToString in the current culture. Other types, and values that fail to convert such as
    ''' DBNull, become an empty field, so the columns stay aligned. With no selection, only the
    ''' trailing null character is copied.
    ''' </summary>
    Private Sub CopyGridToClipBoard()

        Dim row As UltraGridRow
        Dim cell As UltraGridCell
        Dim dt As DataObject
        Dim s As System.Text.StringBuilder
        Dim dv As Decimal
        Dim iv As Integer
        Dim iSv As Short
        Dim fv As Double

        Try

            Trace.WriteLine("frmMain.CopyGridToClipBoard Copy to clip board")
            s = New System.Text.StringBuilder
            If Me.UltraGrid1.Selected.Rows.Count > 0 Then
                For Each row In Me.UltraGrid1.Selected.Rows
                    For Each cell In row.Cells
                        Try
                            Select Case cell.Column.DataType.ToString
                                Case GetType(String).ToString
                                    s.Append(CStr(cell.Value) & ControlChars.Tab)
                                Case GetType(Decimal).ToString
                                    dv = CDec(cell.Value)
                                    s.Append(dv.ToString & ControlChars.Tab)
                                Case GetType(Integer).ToString
                                    iv = CInt(cell.Value)
                                    s.Append(iv.ToString & ControlChars.Tab)
                                Case GetType(Short).ToString
                                    iSv = CShort(cell.Value)
                                    s.Append(iSv.ToString & ControlChars.Tab)
                                Case GetType(Double).ToString
                                    fv = CDbl(cell.Value)
                                    s.Append(fv.ToString & ControlChars.Tab)
                                Case Else
                                    Trace.WriteLine("frmMain.CopyGridToClipBoard Type " & cell.Column.DataType.ToString)
                                    s.Append(ControlChars.Tab)
                            End Select
                        Catch ex As Exception
                            s.Append(ControlChars.Tab)

                        End Try
                    Next
                    s.Append(System.Environment.NewLine)
                Next
            End If
            s.Append(ControlChars.NullChar)

            dt = New DataObject
            ' With autoConvert True, the text can also be read in other compatible formats. The
            ' copy flag of SetDataObject keeps the data on the clipboard after the application
            ' exits.
            dt.SetData(DataFormats.Text, True, s.ToString)

            Clipboard.SetDataObject(dt, True)


        Catch ex As Exception
            Utils.LogError("frmMain.CopyGridToClipBoard", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the active node's Tag, which is either a String or an ArrayList whose first item is
    ''' that String. The first character is returned as the category, and the rest goes out through
    ''' Reference. Args receives the ArrayList, or Nothing for a string tag. Reference and Args are
    ''' cleared first. The result is Nothing when there is no node, no tag, another tag type, or an
    ''' empty tag, which throws in Substring and is logged.
    ''' </summary>
    Private Function GetActiveNodeInfo(ByRef Reference As String, ByRef Args As ArrayList) As String

        Dim tag As Object
        Dim argList As ArrayList

        Dim FullTag As String = Nothing
        Dim ReturnCategory As String = Nothing

        argList = Nothing

        Try
            If Not Reference Is Nothing Then Reference = Nothing
            If Not Args Is Nothing Then Args = Nothing

            If Not UltraTree1.ActiveNode Is Nothing Then
                tag = DirectCast(UltraTree1.ActiveNode, UltraTreeNode).Tag
                If Not tag Is Nothing Then
                    ' Matching on the simple type name means a tag of any other type leaves
                    ' FullTag as Nothing.
                    Select Case tag.GetType.Name
                        Case "ArrayList"
                            'argList as reference
                            argList = DirectCast(tag, ArrayList)
                            FullTag = CType(argList(0), String)
                        Case "String"
                            'Only reference
                            FullTag = CType(tag, String)
                    End Select
                    If Not FullTag Is Nothing Then
                        ReturnCategory = FullTag.Substring(0, 1)
                        Reference = FullTag.Remove(0, 1)
                        Args = argList
                    End If
                End If
            End If

        Catch ex As Exception
            Utils.LogError("frmMain.GetActiveNodeInfo", ex, False)
        End Try

        Return ReturnCategory

    End Function

    ''' <summary>
    ''' On a right-click, the grid element under the pointer is found from the mouse coordinates.
    ''' The popup is shown at Cursor.Position, which is in screen coordinates, rather than at the
    ''' grid-relative position in e.
    ''' </summary>
    Private Sub UltraGrid1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UltraGrid1.MouseDown

        Dim ele As UIElement
        Dim aCol As UltraGridColumn
        Dim aHeader As ColumnHeader
        Dim bShowPopup As Boolean


        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ele = UltraGrid1.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))
                If Not ele Is Nothing Then

                    bShowPopup = False

                    aCol = DirectCast(ele.GetContext(GetType(UltraGridColumn)), UltraGridColumn)
                    If Not aCol Is Nothing Then

                        If aCol.Index = 0 AndAlso m_InCardView Then
                            bShowPopup = True
                        End If
                    End If

                    aHeader = CType(ele.GetContext(GetType(ColumnHeader)), ColumnHeader)
                    If Not aHeader Is Nothing Then
                        bShowPopup = True
                    End If

                    If bShowPopup Then
                        Me.changeFieldLabelsPopup.ShowPopup(Cursor.Position)
                    End If

                End If 'Menu element found

            End If

        Catch ex As Exception
            Trace.WriteLine("frmMain.UltraGrid1_MouseDown Err " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the status bar from the stored panels: the tree panel first when ShowTreeRefresh is
    ''' True, then the status and database panels. SuspendLayout and ResumeLayout keep the clear and
    ''' the adds to a single layout pass.
    ''' </summary>
    Private Sub UpdateStatusBase(ByVal ShowTreeRefresh As Boolean)

        Try
            ConsoleStatusBar.SuspendLayout()
            ConsoleStatusBar.Panels.Clear()

            m_TreeRefreshRequired = ShowTreeRefresh
            If ShowTreeRefresh Then
                ConsoleStatusBar.Panels.Add(m_panelTree)
            End If

            ConsoleStatusBar.Panels.Add(m_panelStatus)
            ConsoleStatusBar.Panels.Add(m_panelDBConn)

            ConsoleStatusBar.ResumeLayout()
            ConsoleStatusBar.ShowPanels = True

        Catch ex As Exception
            Utils.LogError("frmMain.UpdateStatusBase", ex, False)

        End Try
    End Sub

    ''' <summary>
    ''' Option_ColorSchemes is split on ';' and read in groups of three. The first item of each
    ''' group is skipped, and the next two are parsed as hex into the main and alternate colours.
    ''' Scheme n uses items 3n+1 and 3n+2; scheme 2, for example, reads items 7 and 8. If no group
    ''' matches Option_ActiveColorScheme, or a parse fails, m_MainColor and m_AltColor keep their
    ''' previous values.
    ''' </summary>
    Private Sub LoadColorScheme()

        Dim ActiveScheme As Integer
        Dim ColorSchemesSA() As String
        Dim MainRGB As Integer
        Dim AltRGB As Integer
        Dim SchemeStr As String
        Dim MainColor As Color
        Dim AltColor As Color
        Dim TempSchemeNum As Integer
        Dim i As Integer

        Try

            ActiveScheme = UserSettings.Option_ActiveColorScheme
            ColorSchemesSA = UserSettings.Option_ColorSchemes.Split(CType(";", Char))

            MainRGB = 0
            AltRGB = 0

            i = 0
            For Each SchemeStr In ColorSchemesSA
                Select Case i Mod 3
                    Case 0
                        'Nothing to do
                    Case 1
                        MainRGB = Integer.Parse(SchemeStr, System.Globalization.NumberStyles.HexNumber)
                    Case 2
                        AltRGB = Integer.Parse(SchemeStr, System.Globalization.NumberStyles.HexNumber)
                        ' Integer division by 3 turns the item index into the scheme number; for
                        ' example, items 6 to 8 have i \ 3 = 2.
                        TempSchemeNum = i \ 3
                        MainColor = Color.FromArgb(MainRGB)
                        AltColor = Color.FromArgb(AltRGB)
                        If ActiveScheme = TempSchemeNum Then
                            'This is one we want
                            Me.m_MainColor = MainColor
                            Me.m_AltColor = AltColor
                            Exit For
                        End If
                End Select
                i += 1
            Next
            Trace.WriteLine("frmMain.LoadColorScheme Active scheme " & CStr(ActiveScheme) & " " & Format(MainRGB, "X") & " " & Format(AltRGB, "X"))

        Catch ex As Exception
            Utils.LogError("frmMain.LoadColorScheme", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Delete calls DeleteSelectedAssets, and the key is marked handled so no other control
    ''' processes it.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            If e.KeyCode = Keys.Delete Then
                DeleteSelectedAssets()
                e.Handled = True
            End If

        Catch ex As Exception
            Utils.LogError("frmMain.frmMain_KeyDown", ex, False)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the ctlRegKeysToCollect rows ordered by hive and then subkey name. It returns
    ''' Nothing when there is no open database or the fill throws; failures are only traced.
    ''' </summary>
    Private Function UpdateRegKeyToCollect() As DataTable

        Dim dt As DataTable = Nothing
        Dim szSelect As String

        Try
            If m_db Is Nothing OrElse (Not m_db.IsDBOpen) Then
                Trace.WriteLine("frmMain.UpdateRegKeyToCollect Database not open")
                Exit Try
            End If

            Dim tmpDT As New DataTable()
            szSelect = "SELECT RegistryHive, SubKeyName, SubKeyValue FROM ctlRegKeysToCollect ORDER BY 1,2"

            m_db.FillDataTable(szSelect, tmpDT)
            ' dt is assigned only after FillDataTable returns, so if the fill throws, dt stays
            ' Nothing.
            dt = tmpDT

        Catch ex As Exception
            Trace.WriteLine("frmMain.UpdateRegKeyToCollect Err " & ex.Message)
        End Try

        Return dt

    End Function

End Class
