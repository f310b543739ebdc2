#Region " Imports "
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Diagnostics

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.Misc

Imports System.Drawing.Printing
Imports System.Security.Permissions

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Enums "

    Public Enum RowEditMode
        NoEdit = 0
        AddUpdateGenEquipSingleRow
        UpdateGenEquipMultiRow
        UpdateAdmin
        UpdateUserDefined
    End Enum

#End Region

#Region " Private Members "

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Writes every table behind the grid to the file as a header line of column names, one line
    ''' per row and a blank line after each table, with every value followed by a tab. Any exception
    ''' is only written to the trace, and the writer is still closed in the Finally block.
    ''' </summary>
    Private Sub DumpGridToTabFormat(ByVal FileName As String)
        Dim writer As StreamWriter = Nothing
        Try
            ' Create new StreamWriter - always overwrite existing file.
            Dim ds As New DataSet
            ' When the grid is bound to a DataTable, this cast throws and the catch copies the
            ' table into the empty DataSet instead. When the source is Nothing, the cast yields
            ' Nothing and the Return below exits before any file is created.
            Try
                ds = CType(UltraGrid1.DataSource, DataSet)
            Catch expds As Exception

                Dim dt As DataTable = CType(UltraGrid1.DataSource, DataTable)
                ds.Tables.Add(dt.Copy())
            End Try

            If ds Is Nothing Then Return

            ' FileMode.Create replaces any existing file of that name.
            writer = New StreamWriter(New FileStream(FileName, System.IO.FileMode.Create))
            For Each tbl As DataTable In ds.Tables
                Dim lineData As String = ""
                For Each col As DataColumn In tbl.Columns

                    ' Columns named "HiddenCol" or "row###" are left out of the header here and
                    ' out of every row below.
                    Select Case col.ColumnName

                        Case "HiddenCol"
                            Continue For
                        Case "row###"

                            Continue For
                        Case Else
                            lineData &= col.ColumnName & vbTab
                    End Select
                Next

                If Not lineData Is Nothing AndAlso lineData.Trim.Length > 0 Then writer.WriteLine(lineData)

                For Each row As DataRow In tbl.Rows
                    lineData = ""
                    For Each col As DataColumn In tbl.Columns
                        Select Case col.ColumnName
                            Case "HiddenCol"

                                Continue For
                            Case "row###"

                                Continue For
                            Case Else

                                ' The value is read through the Utils helper that matches the
                                ' column's type; a column of any other type logs a trace line and
                                ' is written with ToString.
                                Select Case col.DataType.ToString

                                    Case "System.String"
                                        lineData &= Utils.GetRowString(row, col.ColumnName) & vbTab
                                    Case "System.Int32"
                                        lineData &= CStr(Utils.GetRowInteger(row, col.ColumnName, 0, True)) & vbTab

                                    Case "System.Decimal"
                                        lineData &= CStr(Utils.GetRowDecimal(row, col.ColumnName)) & vbTab

                                    Case "System.DateTime"
                                        lineData &= CStr(Utils.GetRowDate(row, col.ColumnName)) & vbTab
                                    Case "System.Int16"
                                        lineData &= CStr(Utils.GetRowShort(row, col.ColumnName)) & vbTab
                                    Case "System.Double"
                                        lineData &= CStr(Utils.GetRowDouble(row, col.ColumnName)) & vbTab
                                    Case Else
                                        Trace.WriteLine("frmMain.DumpGridToTabFormat Unknown type " & col.DataType.ToString)
                                        lineData &= row(col).ToString & vbTab
                                End Select

                        End Select
                    Next col

                    ' Trim also removes tabs, so a row whose cells are all empty, such as two
                    ' empty string columns giving two bare tabs, is not written.
                    If lineData.Trim.Length > 0 Then writer.WriteLine(lineData)
                Next row
                writer.WriteLine("")

            Next

        Catch ex As Exception
            Trace.WriteLine("frmMain.DumpGridToTabFormat Err " & ex.Message)

        Finally
            If Not writer Is Nothing Then writer.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Walks up from the node to the root and expands every ancestor so that the node can be seen;
    ''' the node itself is not expanded.
    ''' </summary>
    Private Sub ExpandParent(ByVal node As UltraTreeNode)
        If Not node.Parent Is Nothing Then
            node.Parent.Expanded = True
            ' do recursive call.
            ExpandParent(node.Parent)
        End If
    End Sub

    ''' <summary>
    ''' The caller has already lowercased searchCriteria, and node text is lowercased here, so
    ''' matching ignores case. Matches are added to m_TreeNodes parent before children, and that is
    ''' the order in which the search later steps through them. Children are searched even when
    ''' their parent matched.
    ''' </summary>
    Private Sub FindNodesContaining(ByVal searchCriteria As String, ByVal nodeCollection As TreeNodesCollection)
        ' this method loops thru all the nodes in the tree looking for the nodes that contain the search text.
        For Each node As UltraTreeNode In nodeCollection
            If node.Text.ToLower.IndexOf(searchCriteria) > -1 Then
                node.Override.NodeAppearance.BackColor = Color.Yellow
                ExpandParent(node)
                m_TreeNodes.Add(node)
            Else
                ' Resetting the override removes the yellow highlight left by an earlier search.
                node.Override.Reset()
            End If
            ' recursion
            If node.HasNodes Then
                FindNodesContaining(searchCriteria, node.Nodes)
            End If
        Next
    End Sub

    Private Sub SearchAssetTree()
        ' The text is lowercased here, which is why the placeholder check below uses all lowercase
        ' letters.
        Dim searchCriteria As String = CType(UltraToolbarsManager1.Tools.Item("ID_SearchCriteria"), TextBoxTool).Text.ToLower
        If searchCriteria.Length = 0 Then Return
        If searchCriteria = "search asset tree" Then Return


        ' A changed search term starts over: highlights and the match list are cleared, and the
        ' text box is left as it is.
        If Me.m_searchCriteria <> searchCriteria Then
            ' reset any nodes with the color changed, since user typed
            ' a new search criteria
            ClearAssetTreeSearch(False)
        End If

        ' The tree is scanned only once per term. Later Enter presses with the same term skip this
        ' block and just move to the next match.
        If Not m_Searching Then
            m_panelStatus.Text = "Searching asset tree"
            FindNodesContaining(searchCriteria, UltraTree1.Nodes)
            m_panelStatus.Text = ""
            If m_TreeNodes.Count > 0 Then
                ' Starting at -1 makes the step below select match 0 on this same key press. With
                ' three matches, presses one to three select matches 0, 1 and 2, and the fourth
                ' press shows the no-more message.
                m_NodeIndex = -1
                m_Searching = True
                ' The term is stored only when something matched, so pressing Enter again on a
                ' term with no matches scans the tree again and shows the not-found message again.
                m_searchCriteria = searchCriteria
            Else
                ' inform user thru messagebox that search term is not found.
                Dim frm As New frmShowMessage
                frm.Text = "Asset Tree Search"
                frm.Message = "Search term not found"
                frm.ShowDialog(Me)
            End If
        End If

        If m_Searching Then
            ' The index stays on the last match, so every later press with the same term repeats
            ' this message until the term changes.
            If m_NodeIndex = m_TreeNodes.Count - 1 Then
                ' no more to search
                Dim frm As New frmShowMessage
                frm.Text = "Asset Tree Search"
                frm.Message = "There are no more items that meet your search criteria"
                frm.ShowDialog(Me)
            Else
                m_NodeIndex += 1
                Dim node As UltraTreeNode = CType(m_TreeNodes(Me.m_NodeIndex), UltraTreeNode)
                node.Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches depth-first for the first node whose Tag text equals tagValue, selects it, expands
    ''' its ancestors and returns True. Nodes visited before it have their overrides reset. Children
    ''' are searched only under nodes that do not match. An exception, for example a node with no
    ''' Tag, is logged, and the function returns whatever had been found up to that point.
    ''' </summary>
    Private Function SelectNodeContainingTag(ByVal tagValue As String, ByVal nodeCollection As TreeNodesCollection) As Boolean
        ' look for the node with the tag value that matches the one sent in and select it
        Dim foundNode As Boolean = False
        Try
            For Each node As UltraTreeNode In nodeCollection
                foundNode = (node.Tag.ToString = tagValue)
                If foundNode Then

                    node.Selected = True

                    ExpandParent(node)
                Else
                    node.Override.Reset()
                    If node.HasNodes Then foundNode = SelectNodeContainingTag(tagValue, node.Nodes)
                End If
                If foundNode Then Exit For
            Next
        Catch ex As Exception
            Utils.LogError("frmMain.SelectNodeContainingTag", ex, False)
        End Try
        Return foundNode
    End Function

    ''' <summary>
    ''' Clears the override appearance of every node at every depth, which removes all search
    ''' highlights.
    ''' </summary>
    Private Sub ResetAssetTreeNodes(ByVal nodeCollection As TreeNodesCollection)
        For Each node As UltraTreeNode In nodeCollection
            node.Override.Reset()
            If node.HasNodes Then
                ResetAssetTreeNodes(node.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pass True to also forget the term and put the silver placeholder text back in the search
    ''' box. The match list is always emptied and stepping stops; SearchAssetTree sets m_NodeIndex
    ''' back to -1 when it builds a new list.
    ''' </summary>
    Private Sub ClearAssetTreeSearch(ByVal clearCriteria As Boolean)
        If clearCriteria Then
            Me.m_searchCriteria = ""
            Dim txtSearch As TextBoxTool = CType(UltraToolbarsManager1.Tools.Item("ID_SearchCriteria"), TextBoxTool)
            txtSearch.Text = "Search asset tree"
            txtSearch.EditAppearance.ForeColor = Color.Silver
        End If
        ResetAssetTreeNodes(UltraTree1.Nodes)
        m_Searching = False
        m_TreeNodes.Clear()
    End Sub

#End Region

#Region " Private Events for Main Menu, Tree, etc...  "

    Private Sub UltraToolbarsManager1_ToolKeyPress(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolKeyPressEventArgs) Handles UltraToolbarsManager1.ToolKeyPress
        ' Enter in the search box runs or continues the search. Marking the key handled keeps the
        ' toolbar from processing it further.
        If e.Tool.Key = "ID_SearchCriteria" AndAlso CStr(e.KeyChar) = vbCr Then
            SearchAssetTree()
            e.Handled = True
        End If
    End Sub

    Private Sub UltraToolbarsManager1_BeforeToolEnterEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolEnterEditModeEventArgs) Handles UltraToolbarsManager1.BeforeToolEnterEditMode
        If e.Tool.Key = "ID_SearchCriteria" Then
            Dim txtSearch As TextBoxTool = CType(UltraToolbarsManager1.Tools.Item("ID_SearchCriteria"), TextBoxTool)
            ' The placeholder is cleared only if it is still showing, so a real term the user
            ' typed earlier is kept.
            If txtSearch.Text = "Search asset tree" Then
                txtSearch.Text = ""
                txtSearch.EditAppearance.ForeColor = Color.Black
            End If
        End If
    End Sub

    Private Sub UltraToolbarsManager1_AfterToolExitEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.AfterToolExitEditModeEventArgs) Handles UltraToolbarsManager1.AfterToolExitEditMode
        If e.Tool.Key = "ID_SearchCriteria" Then
            Dim txtSearch As TextBoxTool = CType(UltraToolbarsManager1.Tools.Item("ID_SearchCriteria"), TextBoxTool)
            ' Leaving the box empty restores the placeholder and removes all highlights.
            If txtSearch.Text = "" Then
                ClearAssetTreeSearch(True)
            End If
        End If
    End Sub

    Private Sub UltraTree1_SelectionDragStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree1.SelectionDragStart

        ' The tag must be at least one character long, or Substring throws. Only nodes whose tag
        ' starts with "B", "m" or "l", or whose tag is exactly "MWorkGroupDomain", can be dragged.
        Dim tag As String = UltraTree1.ActiveNode.Tag.ToString
        Dim firstChar As String = tag.Substring(0, 1)

        If firstChar = "B" OrElse firstChar = "m" OrElse firstChar = "l" OrElse tag = "MWorkGroupDomain" Then
            UltraTree1.DoDragDrop(UltraTree1.ActiveNode, DragDropEffects.All)
        End If

    End Sub

    Private Sub UltraTree1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles UltraTree1.DragDrop


        Dim nodeCR As NodeComputerRecords
        ' The drag event gives screen coordinates, so they are converted to the tree's client
        ' coordinates before the node under the pointer is looked up.
        Dim pt As Point = UltraTree1.PointToClient(New Point(e.X, e.Y))

        If Not UltraTree1.GetNodeFromPoint(pt) Is Nothing Then

            ' Dropping on a user group sends the assets to its first child node, which is cast to
            ' NodeComputerRecords. Any other target is cast directly; DragOver allows a drop only
            ' over these two node types.
            If TypeOf UltraTree1.GetNodeFromPoint(pt) Is NodeUserGroup Then
                nodeCR = CType(UltraTree1.GetNodeFromPoint(pt).Nodes(0), NodeComputerRecords)
            Else
                nodeCR = CType(UltraTree1.GetNodeFromPoint(pt), NodeComputerRecords)
            End If


            ' All selected nodes are added, not just the node that was passed to DoDragDrop.
            For Each node As UltraTreeNode In UltraTree1.SelectedNodes

                ' For a workgroup node, the tag of each child is added in place of the group's own
                ' tag.
                If node.Tag.ToString = "MWorkGroupDomain" Then
                    For Each nodeSub As UltraTreeNode In node.Nodes
                        nodeCR.AddAsset(nodeSub.Tag.ToString)
                    Next
                Else
                    nodeCR.AddAsset(node.Tag.ToString)
                End If

            Next

            ' The selection is cleared so that the dropped nodes are not included in the next
            ' drag.
            UltraTree1.SelectedNodes.Clear()
            UltraTree1.ActiveNode.Selected = False
        End If


    End Sub

    Private Sub UltraTree1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles UltraTree1.DragOver
        Dim pt As Point = UltraTree1.PointToClient(New Point(e.X, e.Y))
        Dim nnn As UltraTreeNode = UltraTree1.GetNodeFromPoint(pt)

        ' Copy is offered only over a user group or a computer-records node. Empty space returns
        ' Nothing from GetNodeFromPoint, fails both type tests and gets None.
        If TypeOf UltraTree1.GetNodeFromPoint(pt) Is NodeUserGroup OrElse TypeOf UltraTree1.GetNodeFromPoint(pt) Is NodeComputerRecords Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

#End Region

End Class
