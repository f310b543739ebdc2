' Stand-in for the Infragistics UltraWinTree control (not available here): UltraTree and its node
' model, built on a plain Windows Forms TreeView.
'
' The nodes are a model of their own (UltraTreeNode, TreeNodesCollection): the program creates and
' subclasses nodes before they join a tree, fills trees from worker threads and shows one node
' collection in a second tree. Each UltraTree mirrors the collection it shows into a TreeView it
' hosts (TreeNode.Tag = model node). Changes made on the tree's own thread are applied to the view at
' once; changes made on other threads mark the view stale and it is rebuilt on its own thread.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Namespace Global.Infragistics.Win.UltraWinTree

    ''' <summary>
    ''' Each node keeps its text, expanded flag, check state and an Override. Every change to a node
    ''' or collection is reported, through ViewsOf, to each UltraTree whose root collection sits at
    ''' or above that node. The tree then either patches its TreeView in ApplyChange or, when the
    ''' change came from another thread or a patch threw, rebuilds the whole view in EnsureSynced.
    ''' EnsureSynced runs on the 200 ms timer tick and before most calls that touch the view.
    ''' Selection lives in SelectedNodesCollection and changes either from code (SetNodeSelected,
    ''' ClearSelection) or from the hosted NodeView, which passes its select, expand, check,
    ''' label-edit, mouse, key and drag events to the tree; the m_Quiet counter keeps the tree's own
    ''' view changes out of those handlers. Sorted collections order their nodes by case-insensitive
    ''' text, and all model access goes through the one shared SyncRoot lock.
    ''' </summary>
    Public Class UltraTree
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event AfterSelect As EventHandler(Of SelectEventArgs)
        Public Event BeforeSelect As EventHandler(Of BeforeSelectEventArgs)
        Public Event AfterLabelEdit As EventHandler(Of NodeEventArgs)
        Public Event SelectionDragStart As EventHandler

        Private ReadOnly m_View As NodeView
        Private ReadOnly m_Selected As SelectedNodesCollection
        Private ReadOnly m_Map As New Dictionary(Of UltraTreeNode, TreeNode)
        Private ReadOnly m_UiThread As Integer
        Private ReadOnly m_Timer As New System.Windows.Forms.Timer()
        Private m_Nodes As TreeNodesCollection
        Private m_Override As Override
        Private m_Active As UltraTreeNode
        Private m_Dirty As Boolean          ' view is stale: rebuild it on the UI thread
        Private m_Quiet As Integer          ' > 0 while the tree itself changes the view
        Private m_Batching As Boolean       ' view painting held until the current handler returns

        Public Sub New()
            m_UiThread = Thread.CurrentThread.ManagedThreadId
            m_View = New NodeView(Me)
            m_View.Dock = DockStyle.Fill
            m_View.HideSelection = False
            Controls.Add(m_View)
            m_Selected = New SelectedNodesCollection(Me, Nothing)
            Override = New Override()
            Nodes = New TreeNodesCollection(Nothing)
            m_Timer.Interval = 200
            AddHandler m_Timer.Tick, Sub(s, e) EnsureSynced()
            Size = New Size(150, 150)
        End Sub

        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
            ApplyTreeOverride()
        End Sub

        Public Property [Nodes] As TreeNodesCollection
            Get
                Return m_Nodes
            End Get
            Set(ByVal value As TreeNodesCollection)
                If value Is Nothing Then value = New TreeNodesCollection(Nothing)
                SyncLock TreeNodesCollection.SyncRoot
                    If m_Nodes IsNot Nothing Then m_Nodes.Views.Remove(Me)
                    m_Nodes = value
                    m_Nodes.Views.Add(Me)
                    m_Active = Nothing
                    m_Selected.SetItems(New UltraTreeNode() {})
                End SyncLock
                MarkDirty()
                If OnUiThread() Then EnsureSynced()
            End Set
        End Property

        Public Property [Override] As Override
            Get
                Return m_Override
            End Get
            Set(ByVal value As Override)
                If m_Override IsNot Nothing Then RemoveHandler m_Override.Changed, AddressOf TreeOverrideChanged
                m_Override = If(value, New Override())
                AddHandler m_Override.Changed, AddressOf TreeOverrideChanged
                ApplyTreeOverride()
            End Set
        End Property

        Public Property [ImageList] As System.Windows.Forms.ImageList
            Get
                Return m_View.ImageList
            End Get
            Set(ByVal value As System.Windows.Forms.ImageList)
                m_View.ImageList = value
            End Set
        End Property

        Public Overrides Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
            Set(ByVal value As Boolean)
                MyBase.AllowDrop = value
                m_View.AllowDrop = value
            End Set
        End Property

        ' The active node has the focus highlight; setting it raises no select events.
        Public Property [ActiveNode] As UltraTreeNode
            Get
                Return m_Active
            End Get
            Set(ByVal value As UltraTreeNode)
                m_Active = value
                Highlight(value)
            End Set
        End Property

        Public ReadOnly Property [SelectedNodes] As SelectedNodesCollection
            Get
                Return m_Selected
            End Get
        End Property

        Public Sub [CollapseAll]()
            For Each n In AllNodes(m_Nodes)
                n.SetExpandedState(False)
            Next
            If OnUiThread() Then
                EnsureSynced()
                Quiet(Sub() m_View.CollapseAll())
            End If
        End Sub

        Public Sub [ExpandAll](ByVal type As ExpandAllType)
            For Each n In AllNodes(m_Nodes)
                If type = ExpandAllType.Always OrElse n.HasNodes Then n.SetExpandedState(True)
            Next
            If OnUiThread() Then
                EnsureSynced()
                m_View.ExpandAll()
            End If
        End Sub

        ' First node anywhere in the tree with this key (keys are compared exactly).
        Public Function [GetNodeByKey](ByVal key As String) As UltraTreeNode
            For Each n In AllNodes(m_Nodes)
                If String.Equals(n.Key, key, StringComparison.Ordinal) Then Return n
            Next
            Return Nothing
        End Function

        ' Point in this control's client coordinates.
        Public Function [GetNodeFromPoint](ByVal point As System.Drawing.Point) As UltraTreeNode
            EnsureSynced()
            If Not IsHandleCreated Then Return Nothing
            Dim tn = m_View.GetNodeAt(m_View.PointToClient(PointToScreen(point)))
            If tn Is Nothing Then Return Nothing
            Return TryCast(tn.Tag, UltraTreeNode)
        End Function

        Public Function [GetNodeFromPoint](ByVal x As Integer, ByVal y As Integer) As UltraTreeNode
            Return GetNodeFromPoint(New Point(x, y))
        End Function

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            m_View.Focus()
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            m_Timer.Start()
            EnsureSynced()
        End Sub

        Protected Overrides Sub OnHandleDestroyed(ByVal e As EventArgs)
            m_Timer.Stop()
            MyBase.OnHandleDestroyed(e)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                m_Timer.Dispose()
                SyncLock TreeNodesCollection.SyncRoot
                    m_Nodes.Views.Remove(Me)
                End SyncLock
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' ---- selection (model side) ----

        ' Selects or unselects a node from code, raising BeforeSelect (cancelable) and AfterSelect.
        Friend Sub SetNodeSelected(ByVal node As UltraTreeNode, ByVal selected As Boolean)
            Dim now As New List(Of UltraTreeNode)(m_Selected.Items)
            If selected Then
                If now.Count = 1 AndAlso now(0) Is node Then Return
                now = New List(Of UltraTreeNode) From {node}
            Else
                If Not now.Remove(node) Then Return
            End If
            If ChangeSelection(now) AndAlso selected Then Highlight(node)
        End Sub

        Friend Sub ClearSelection()
            If m_Selected.Count > 0 Then ChangeSelection(New List(Of UltraTreeNode)())
        End Sub

        Private Function ChangeSelection(ByVal now As List(Of UltraTreeNode)) As Boolean
            Dim args As New BeforeSelectEventArgs(New SelectedNodesCollection(Nothing, now))
            RaiseEvent BeforeSelect(Me, args)
            If args.Cancel Then Return False
            m_Selected.SetItems(now)
            RaiseEvent AfterSelect(Me, New SelectEventArgs())
            Return True
        End Function

        ' ---- view events (called by the hosted TreeView) ----

        Friend Sub ViewBeforeSelect(ByVal e As TreeViewCancelEventArgs)
            If m_Quiet > 0 Then Return
            ' The TreeView selects on its own when it gets the focus (Action Unknown); the tree does
            ' not. A right click does not select either: the program's MouseDown handler does that.
            If e.Action = TreeViewAction.Unknown OrElse (e.Action = TreeViewAction.ByMouse AndAlso Control.MouseButtons = MouseButtons.Right) Then
                e.Cancel = True
                Return
            End If
            Dim node = TryCast(e.Node.Tag, UltraTreeNode)
            If node Is Nothing OrElse (m_Selected.Count = 1 AndAlso m_Selected(0) Is node) Then Return
            Dim args As New BeforeSelectEventArgs(New SelectedNodesCollection(Nothing, New List(Of UltraTreeNode) From {node}))
            RaiseEvent BeforeSelect(Me, args)
            e.Cancel = args.Cancel
        End Sub

        Friend Sub ViewAfterSelect(ByVal e As TreeViewEventArgs)
            If m_Quiet > 0 Then Return
            Dim node = TryCast(e.Node.Tag, UltraTreeNode)
            If node Is Nothing Then Return
            m_Active = node
            If m_Selected.Count = 1 AndAlso m_Selected(0) Is node Then Return
            m_Selected.SetItems(New UltraTreeNode() {node})
            RaiseEvent AfterSelect(Me, New SelectEventArgs())
        End Sub

        ' A click on the highlighted node after the selection was cleared selects it again.
        Friend Sub ViewClicked(ByVal tn As TreeNode)
            Dim node = TryCast(tn.Tag, UltraTreeNode)
            If node Is Nothing OrElse m_Selected.Contains(node) Then Return
            Dim args As New BeforeSelectEventArgs(New SelectedNodesCollection(Nothing, New List(Of UltraTreeNode) From {node}))
            RaiseEvent BeforeSelect(Me, args)
            If args.Cancel Then Return
            m_Active = node
            m_Selected.SetItems(New UltraTreeNode() {node})
            RaiseEvent AfterSelect(Me, New SelectEventArgs())
        End Sub

        Friend Sub ViewExpandChanged(ByVal tn As TreeNode)
            Dim node = TryCast(tn.Tag, UltraTreeNode)
            If node IsNot Nothing Then node.SetExpandedState(tn.IsExpanded)
        End Sub

        Friend Sub ViewAfterCheck(ByVal tn As TreeNode)
            If m_Quiet > 0 Then Return
            Dim node = TryCast(tn.Tag, UltraTreeNode)
            If node IsNot Nothing Then node.SetCheckedState(If(tn.Checked, CheckState.Checked, CheckState.Unchecked))
        End Sub

        Friend Sub ViewAfterLabelEdit(ByVal e As NodeLabelEditEventArgs)
            m_View.LabelEdit = False
            Dim node = TryCast(e.Node.Tag, UltraTreeNode)
            If node Is Nothing OrElse e.Label Is Nothing Then Return
            ' The model takes the new text (and shows it); the handler may still change it back.
            e.CancelEdit = True
            node.Text = e.Label
            RaiseEvent AfterLabelEdit(Me, New NodeEventArgs())
        End Sub

        Friend Sub ViewItemDrag()
            RaiseEvent SelectionDragStart(Me, EventArgs.Empty)
        End Sub

        Friend Sub ForwardMouseDown(ByVal e As MouseEventArgs)
            OnMouseDown(ToClient(e))
        End Sub

        Friend Sub ForwardMouseUp(ByVal e As MouseEventArgs)
            OnMouseUp(ToClient(e))
        End Sub

        Friend Sub ForwardClick(ByVal e As EventArgs)
            OnClick(e)
        End Sub

        Friend Sub ForwardDoubleClick(ByVal e As EventArgs)
            OnDoubleClick(e)
        End Sub

        Friend Sub ForwardKeyDown(ByVal e As KeyEventArgs)
            OnKeyDown(e)
        End Sub

        Friend Sub ForwardKeyPress(ByVal e As KeyPressEventArgs)
            OnKeyPress(e)
        End Sub

        Friend Sub ForwardDrag(ByVal kind As Integer, ByVal e As DragEventArgs)
            Select Case kind
                Case 0 : OnDragEnter(e)
                Case 1 : OnDragOver(e)
                Case 2 : OnDragDrop(e)
            End Select
        End Sub

        Private Function ToClient(ByVal e As MouseEventArgs) As MouseEventArgs
            Dim p = PointToClient(m_View.PointToScreen(e.Location))
            Return New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta)
        End Function

        ' ---- node operations that need the view ----

        Friend Sub BringNodeIntoView(ByVal node As UltraTreeNode)
            If Not OnUiThread() Then Return
            EnsureSynced()
            Dim tn As TreeNode = Nothing
            If m_Map.TryGetValue(node, tn) Then tn.EnsureVisible()
        End Sub

        Friend Sub BeginNodeEdit(ByVal node As UltraTreeNode)
            If Not OnUiThread() Then Return
            EnsureSynced()
            Dim tn As TreeNode = Nothing
            If Not m_Map.TryGetValue(node, tn) Then Return
            m_View.LabelEdit = True
            tn.EnsureVisible()
            tn.BeginEdit()
        End Sub

        Private Sub Highlight(ByVal node As UltraTreeNode)
            If Not OnUiThread() Then Return
            EnsureSynced()
            Dim tn As TreeNode = Nothing
            If node IsNot Nothing Then m_Map.TryGetValue(node, tn)
            Quiet(Sub() m_View.SelectedNode = tn)
        End Sub

        ' ---- keeping the view in step with the model ----

        Private Function OnUiThread() As Boolean
            Return Thread.CurrentThread.ManagedThreadId = m_UiThread
        End Function

        Private Sub Quiet(ByVal action As Action)
            m_Quiet += 1
            Try
                action()
            Finally
                m_Quiet -= 1
            End Try
        End Sub

        Private Sub MarkDirty()
            SyncLock TreeNodesCollection.SyncRoot
                m_Dirty = True
            End SyncLock
        End Sub

        ' Holds painting while a handler makes many changes; released when the handler returns.
        Private Sub StartBatch()
            If m_Batching OrElse Not IsHandleCreated Then Return
            m_Batching = True
            m_View.BeginUpdate()
            BeginInvoke(New MethodInvoker(AddressOf EndBatch))
        End Sub

        Private Sub EndBatch()
            If Not m_Batching Then Return
            m_Batching = False
            m_View.EndUpdate()
        End Sub

        ' Brings the view up to date (UI thread only): rebuilds it if it was marked stale.
        Private Sub EnsureSynced()
            If Not OnUiThread() Then Return
            EndBatch()
            Dim dirty As Boolean
            SyncLock TreeNodesCollection.SyncRoot
                dirty = m_Dirty
                m_Dirty = False
                If dirty Then Rebuild()
            End SyncLock
        End Sub

        Private Sub Rebuild()
            Dim top = If(m_View.TopNode IsNot Nothing, TryCast(m_View.TopNode.Tag, UltraTreeNode), Nothing)
            m_Quiet += 1
            m_View.BeginUpdate()
            Try
                m_View.Nodes.Clear()
                m_Map.Clear()
                For Each n In m_Nodes.List
                    m_View.Nodes.Add(MakeViewNode(DirectCast(n, UltraTreeNode)))
                Next
                For Each tn As TreeNode In m_View.Nodes
                    ApplyExpanded(tn)
                Next
                PruneSelection()
                Dim sel As TreeNode = Nothing
                Dim shown = If(m_Active, If(m_Selected.Count > 0, m_Selected(0), Nothing))
                If shown IsNot Nothing Then m_Map.TryGetValue(shown, sel)
                m_View.SelectedNode = sel
                Dim topNode As TreeNode = Nothing
                If top IsNot Nothing AndAlso m_Map.TryGetValue(top, topNode) Then m_View.TopNode = topNode
            Finally
                m_View.EndUpdate()
                m_Quiet -= 1
            End Try
        End Sub

        Private Function MakeViewNode(ByVal node As UltraTreeNode) As TreeNode
            Dim tn As New TreeNode()
            tn.Tag = node
            m_Map(node) = tn
            ApplyLook(node, tn)
            For Each c In node.Nodes.List
                tn.Nodes.Add(MakeViewNode(DirectCast(c, UltraTreeNode)))
            Next
            Return tn
        End Function

        Private Sub ApplyExpanded(ByVal tn As TreeNode)
            Dim node = DirectCast(tn.Tag, UltraTreeNode)
            If node.Expanded AndAlso tn.Nodes.Count > 0 Then tn.Expand()
            For Each c As TreeNode In tn.Nodes
                ApplyExpanded(c)
            Next
        End Sub

        Private Sub ApplyLook(ByVal node As UltraTreeNode, ByVal tn As TreeNode)
            Dim text = If(node.Text, "")
            If tn.Text <> text Then tn.Text = text
            Dim look = node.Override.NodeAppearance
            Dim image = -1
            ' Only a numeric Appearance.Image is used here, as an index into the ImageList; an
            ' Image object set on the appearance leaves the node without a picture. Infragistics
            ' also draws an Image assigned directly.
            If look.Image IsNot Nothing AndAlso TypeOf look.Image Is IConvertible AndAlso Not TypeOf look.Image Is String Then
                image = Convert.ToInt32(look.Image)
            End If
            If tn.ImageIndex <> image Then
                tn.ImageIndex = image
                tn.SelectedImageIndex = image
            End If
            If tn.BackColor <> look.BackColor Then tn.BackColor = look.BackColor
            If tn.ForeColor <> look.ForeColor Then tn.ForeColor = look.ForeColor
            ' Only Checked gives a ticked box, so Indeterminate is shown as unchecked, and
            ' NodeStyle here has no tri-state value. Infragistics can show a third, indeterminate
            ' check state.
            Dim check = (node.CheckedState = CheckState.Checked)
            If tn.Checked <> check Then tn.Checked = check
        End Sub

        ' Drops active/selected nodes that are no longer in this tree.
        Private Sub PruneSelection()
            If m_Active IsNot Nothing AndAlso Not Shows(m_Active) Then m_Active = Nothing
            Dim keep As New List(Of UltraTreeNode)
            For Each n In m_Selected.Items
                If Shows(n) Then keep.Add(n)
            Next
            If keep.Count <> m_Selected.Count Then m_Selected.SetItems(keep)
        End Sub

        ' True when the node is (under) this tree's root collection.
        Private Function Shows(ByVal node As UltraTreeNode) As Boolean
            Dim c = node.ParentCollection
            While c IsNot Nothing
                If c Is m_Nodes Then Return True
                c = If(c.OwnerNode IsNot Nothing, c.OwnerNode.ParentCollection, Nothing)
            End While
            Return False
        End Function

        ' The TreeNodeCollection that shows a model collection, or Nothing when it is not shown.
        Private Function ViewCollection(ByVal coll As TreeNodesCollection) As TreeNodeCollection
            If coll Is m_Nodes Then Return m_View.Nodes
            Dim tn As TreeNode = Nothing
            If coll.OwnerNode IsNot Nothing AndAlso m_Map.TryGetValue(coll.OwnerNode, tn) Then Return tn.Nodes
            Return Nothing
        End Function

        ' Called by the model after a change below this tree's root (any thread, outside the lock).
        Friend Sub ModelChanged(ByVal change As ModelChange, ByVal coll As TreeNodesCollection, ByVal node As UltraTreeNode, ByVal index As Integer)
            If Not OnUiThread() Then
                MarkDirty()
                Return
            End If
            If m_Dirty Then Return
            StartBatch()
            m_Quiet += 1
            Try
                SyncLock TreeNodesCollection.SyncRoot
                    ApplyChange(change, coll, node, index)
                End SyncLock
            Catch ex As Exception
                ' The view lost step with the model: rebuild it.
                m_Dirty = True
            Finally
                m_Quiet -= 1
            End Try
            If m_Dirty Then EnsureSynced()
        End Sub

        Private Sub ApplyChange(ByVal change As ModelChange, ByVal coll As TreeNodesCollection, ByVal node As UltraTreeNode, ByVal index As Integer)
            Dim tn As TreeNode = Nothing
            Select Case change
                Case ModelChange.Inserted
                    Dim target = ViewCollection(coll)
                    If target Is Nothing Then Return
                    tn = MakeViewNode(node)
                    target.Insert(index, tn)
                    ApplyExpanded(tn)
                    If coll.OwnerNode IsNot Nothing AndAlso coll.OwnerNode.Expanded AndAlso tn.Parent IsNot Nothing Then tn.Parent.Expand()
                Case ModelChange.Removed
                    If Not m_Map.TryGetValue(node, tn) Then Return
                    Unmap(tn)
                    tn.Remove()
                    AfterRemove()
                Case ModelChange.Cleared
                    Dim target = ViewCollection(coll)
                    If target Is Nothing Then Return
                    For Each c As TreeNode In target
                        Unmap(c)
                    Next
                    target.Clear()
                    AfterRemove()
                Case ModelChange.Reordered
                    Dim target = ViewCollection(coll)
                    If target Is Nothing Then Return
                    Dim selected = m_View.SelectedNode
                    Dim items As New List(Of TreeNode)
                    For Each n In coll.List
                        If m_Map.TryGetValue(DirectCast(n, UltraTreeNode), tn) Then items.Add(tn)
                    Next
                    For Each c In items
                        c.Remove()
                    Next
                    For Each c In items
                        target.Add(c)
                    Next
                    If selected IsNot Nothing AndAlso selected.TreeView Is m_View Then m_View.SelectedNode = selected
                Case ModelChange.Look
                    If m_Map.TryGetValue(node, tn) Then ApplyLook(node, tn)
                Case ModelChange.Expanded
                    If m_Map.TryGetValue(node, tn) Then
                        If node.Expanded Then tn.Expand() Else tn.Collapse()
                    End If
            End Select
        End Sub

        Private Sub Unmap(ByVal tn As TreeNode)
            Dim node = TryCast(tn.Tag, UltraTreeNode)
            If node IsNot Nothing Then m_Map.Remove(node)
            For Each c As TreeNode In tn.Nodes
                Unmap(c)
            Next
        End Sub

        Private Sub AfterRemove()
            PruneSelection()
            Dim tn As TreeNode = Nothing
            If m_Active IsNot Nothing Then m_Map.TryGetValue(m_Active, tn)
            m_View.SelectedNode = tn
        End Sub

        ' ---- tree-level override (check boxes) ----

        Private Sub TreeOverrideChanged(ByVal sender As Object, ByVal e As EventArgs)
            ApplyTreeOverride()
        End Sub

        Private Sub ApplyTreeOverride()
            If m_Override Is Nothing Then Return
            Dim checks = (m_Override.NodeStyle = NodeStyle.CheckBox)
            If m_View.CheckBoxes <> checks Then m_View.CheckBoxes = checks
        End Sub

        Private Shared Function AllNodes(ByVal coll As TreeNodesCollection) As List(Of UltraTreeNode)
            Dim result As New List(Of UltraTreeNode)
            SyncLock TreeNodesCollection.SyncRoot
                AddAll(coll, result)
            End SyncLock
            Return result
        End Function

        Private Shared Sub AddAll(ByVal coll As TreeNodesCollection, ByVal result As List(Of UltraTreeNode))
            For Each o In coll.List
                Dim n = DirectCast(o, UltraTreeNode)
                result.Add(n)
                AddAll(n.Nodes, result)
            Next
        End Sub

        ' The TreeView the tree shows its nodes in; it hands its events to the UltraTree.
        Private Class NodeView
            Inherits TreeView

            Private ReadOnly m_Owner As UltraTree

            Public Sub New(ByVal owner As UltraTree)
                m_Owner = owner
            End Sub

            Protected Overrides Sub OnBeforeSelect(ByVal e As TreeViewCancelEventArgs)
                MyBase.OnBeforeSelect(e)
                m_Owner.ViewBeforeSelect(e)
            End Sub

            Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
                MyBase.OnAfterSelect(e)
                m_Owner.ViewAfterSelect(e)
            End Sub

            Protected Overrides Sub OnAfterExpand(ByVal e As TreeViewEventArgs)
                MyBase.OnAfterExpand(e)
                m_Owner.ViewExpandChanged(e.Node)
            End Sub

            Protected Overrides Sub OnAfterCollapse(ByVal e As TreeViewEventArgs)
                MyBase.OnAfterCollapse(e)
                m_Owner.ViewExpandChanged(e.Node)
            End Sub

            Protected Overrides Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
                MyBase.OnAfterCheck(e)
                m_Owner.ViewAfterCheck(e.Node)
            End Sub

            Protected Overrides Sub OnAfterLabelEdit(ByVal e As NodeLabelEditEventArgs)
                MyBase.OnAfterLabelEdit(e)
                m_Owner.ViewAfterLabelEdit(e)
            End Sub

            Protected Overrides Sub OnItemDrag(ByVal e As ItemDragEventArgs)
                MyBase.OnItemDrag(e)
                m_Owner.ViewItemDrag()
            End Sub

            Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
                MyBase.OnMouseDown(e)
                If e.Button = MouseButtons.Left Then
                    Dim tn = GetNodeAt(e.Location)
                    If tn IsNot Nothing AndAlso tn Is SelectedNode Then m_Owner.ViewClicked(tn)
                End If
                m_Owner.ForwardMouseDown(e)
            End Sub

            Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
                MyBase.OnMouseUp(e)
                m_Owner.ForwardMouseUp(e)
            End Sub

            Protected Overrides Sub OnClick(ByVal e As EventArgs)
                MyBase.OnClick(e)
                m_Owner.ForwardClick(e)
            End Sub

            Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
                MyBase.OnDoubleClick(e)
                m_Owner.ForwardDoubleClick(e)
            End Sub

            Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
                MyBase.OnKeyDown(e)
                m_Owner.ForwardKeyDown(e)
            End Sub

            Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
                MyBase.OnKeyPress(e)
                m_Owner.ForwardKeyPress(e)
            End Sub

            Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
                MyBase.OnDragEnter(e)
                m_Owner.ForwardDrag(0, e)
            End Sub

            Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
                MyBase.OnDragOver(e)
                m_Owner.ForwardDrag(1, e)
            End Sub

            Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
                MyBase.OnDragDrop(e)
                m_Owner.ForwardDrag(2, e)
            End Sub
        End Class
    End Class

    Friend Enum ModelChange
        Inserted
        Removed
        Cleared
        Reordered
        Look
        Expanded
    End Enum

    Public Class UltraTreeNode
        Inherits Infragistics.Shared.KeyedSubObjectBase

        Private ReadOnly m_Nodes As TreeNodesCollection
        Private m_Override As Override
        Private m_Text As String
        Private m_Expanded As Boolean
        Private m_Checked As CheckState
        Friend ParentCollection As TreeNodesCollection

        Public Sub New()
            m_Nodes = New TreeNodesCollection(Me)
            m_Override = New Override()
            AddHandler m_Override.Changed, AddressOf OverrideChanged
        End Sub

        Public Sub New(ByVal key As String, ByVal text As String)
            Me.New()
            Me.Key = key
            m_Text = text
        End Sub

        ' Copies text, key, tag, settings and (deep) the child nodes of another node.
        Protected Overridable Sub InitializeFrom(ByVal node As UltraTreeNode)
            Key = node.Key
            Tag = node.Tag
            Text = node.Text
            m_Expanded = node.m_Expanded
            m_Checked = node.m_Checked
            m_Override.CopyFrom(node.Override)
            For Each o In node.Nodes.All
                Dim child = DirectCast(o, UltraTreeNode)
                Dim copy As UltraTreeNode
                Try
                    copy = DirectCast(Activator.CreateInstance(child.GetType(), True), UltraTreeNode)
                Catch ex As Exception
                    copy = New UltraTreeNode()
                End Try
                copy.InitializeFrom(child)
                m_Nodes.Add(copy)
            Next
        End Sub

        Public Property [Text] As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                If String.Equals(m_Text, value, StringComparison.Ordinal) Then Return
                m_Text = value
                Dim coll = ParentCollection
                If coll IsNot Nothing Then coll.Reposition(Me)
                Notify(ModelChange.Look)
            End Set
        End Property

        Public ReadOnly Property [Nodes] As TreeNodesCollection
            Get
                Return m_Nodes
            End Get
        End Property

        Public ReadOnly Property [Override] As Override
            Get
                Return m_Override
            End Get
        End Property

        Public ReadOnly Property [Parent] As UltraTreeNode
            Get
                Dim coll = ParentCollection
                Return If(coll Is Nothing, Nothing, coll.OwnerNode)
            End Get
        End Property

        Public ReadOnly Property [HasNodes] As Boolean
            Get
                Return m_Nodes.Count > 0
            End Get
        End Property

        Public Property [Expanded] As Boolean
            Get
                Return m_Expanded
            End Get
            Set(ByVal value As Boolean)
                If m_Expanded = value Then Return
                m_Expanded = value
                Notify(ModelChange.Expanded)
            End Set
        End Property

        Public Property [CheckedState] As System.Windows.Forms.CheckState
            Get
                Return m_Checked
            End Get
            Set(ByVal value As System.Windows.Forms.CheckState)
                If m_Checked = value Then Return
                m_Checked = value
                Notify(ModelChange.Look)
            End Set
        End Property

        ' Selecting raises the tree's BeforeSelect and AfterSelect.
        Public Property [Selected] As Boolean
            Get
                Dim tree = FindTree()
                Return tree IsNot Nothing AndAlso tree.SelectedNodes.Contains(Me)
            End Get
            Set(ByVal value As Boolean)
                Dim tree = FindTree()
                If tree IsNot Nothing Then tree.SetNodeSelected(Me, value)
            End Set
        End Property

        Public Sub [BringIntoView]()
            Dim tree = FindTree()
            If tree IsNot Nothing Then tree.BringNodeIntoView(Me)
        End Sub

        ' In-place label editing; the tree raises AfterLabelEdit when the user commits.
        Public Sub [BeginEdit]()
            Dim tree = FindTree()
            If tree IsNot Nothing Then tree.BeginNodeEdit(Me)
        End Sub

        Public Sub [Remove]()
            Dim coll = ParentCollection
            If coll IsNot Nothing Then coll.Remove(Me)
        End Sub

        Friend Sub SetExpandedState(ByVal value As Boolean)
            m_Expanded = value
        End Sub

        Friend Sub SetCheckedState(ByVal value As CheckState)
            m_Checked = value
        End Sub

        ' The tree showing this node (the most recently attached one when several show it).
        Friend Function FindTree() As UltraTree
            Dim views = ViewsOf(ParentCollection)
            Return If(views.Count > 0, views(views.Count - 1), Nothing)
        End Function

        Private Sub OverrideChanged(ByVal sender As Object, ByVal e As EventArgs)
            m_Nodes.Resort()
            Notify(ModelChange.Look)
        End Sub

        Private Sub Notify(ByVal change As ModelChange)
            Dim coll = ParentCollection
            If coll Is Nothing Then Return
            For Each tree In ViewsOf(coll)
                tree.ModelChanged(change, coll, Me, -1)
            Next
        End Sub

        ' Every tree whose root collection is this collection or one above it.
        Friend Shared Function ViewsOf(ByVal coll As TreeNodesCollection) As List(Of UltraTree)
            Dim result As New List(Of UltraTree)
            SyncLock TreeNodesCollection.SyncRoot
                While coll IsNot Nothing
                    result.AddRange(coll.Views)
                    coll = If(coll.OwnerNode IsNot Nothing, coll.OwnerNode.ParentCollection, Nothing)
                End While
            End SyncLock
            Return result
        End Function
    End Class

    Public Class TreeNodesCollection
        Inherits Infragistics.Shared.KeyedSubObjectsCollectionBase

        ' One lock for all node models: trees are filled from worker threads.
        Friend Shared ReadOnly SyncRoot As New Object()
        Friend ReadOnly OwnerNode As UltraTreeNode        ' Nothing for a tree's root collection
        Friend ReadOnly Views As New List(Of UltraTree)   ' trees showing this collection as their root
        Private m_Override As Override

        Friend Sub New(ByVal owner As UltraTreeNode)
            OwnerNode = owner
        End Sub

        ' Settings for the nodes of this collection (Sort keeps them in order).
        Public ReadOnly Property [Override] As Override
            Get
                If m_Override Is Nothing Then
                    m_Override = New Override()
                    AddHandler m_Override.Changed, Sub(s, e) Resort()
                End If
                Return m_Override
            End Get
        End Property

        Public Function [Add]() As UltraTreeNode
            Dim node As New UltraTreeNode()
            Add(node)
            Return node
        End Function

        Public Function [Add](ByVal key As String, ByVal text As String) As UltraTreeNode
            Dim node As New UltraTreeNode(key, text)
            Add(node)
            Return node
        End Function

        Public Sub [Add](ByVal node As UltraTreeNode)
            If node Is Nothing Then Throw New ArgumentNullException("node")
            If node.ParentCollection IsNot Nothing Then node.Remove()
            Dim index As Integer
            SyncLock SyncRoot
                index = SortedIndex(node)
                List.Insert(index, node)
                node.ParentCollection = Me
            End SyncLock
            RaiseAdded(node)
            Notify(ModelChange.Inserted, node, index)
        End Sub

        Friend Sub Remove(ByVal node As UltraTreeNode)
            SyncLock SyncRoot
                If Not List.Remove(node) Then Return
            End SyncLock
            Notify(ModelChange.Removed, node, -1)
            node.ParentCollection = Nothing
            RaiseRemoved(node)
        End Sub

        Public Sub [Clear]()
            Dim removed As Infragistics.Shared.KeyedSubObjectBase()
            SyncLock SyncRoot
                removed = List.ToArray()
                List.Clear()
            End SyncLock
            If removed.Length = 0 Then Return
            Notify(ModelChange.Cleared, Nothing, -1)
            For Each n In removed
                DirectCast(n, UltraTreeNode).ParentCollection = Nothing
                RaiseRemoved(n)
            Next
        End Sub

        Public Function [Exists](ByVal key As String) As Boolean
            Return Me.Item(key) IsNot Nothing
        End Function

        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraTreeNode
            Get
                SyncLock SyncRoot
                    Return DirectCast(List(index), UltraTreeNode)
                End SyncLock
            End Get
        End Property

        ' First node of this collection with the key, or Nothing.
        Default Public ReadOnly Property [Item](ByVal key As String) As UltraTreeNode
            Get
                SyncLock SyncRoot
                    For Each n In List
                        If String.Equals(n.Key, key, StringComparison.Ordinal) Then Return DirectCast(n, UltraTreeNode)
                    Next
                End SyncLock
                Return Nothing
            End Get
        End Property

        ' A snapshot of the nodes.
        Public ReadOnly Property [All] As Object()
            Get
                SyncLock SyncRoot
                    Return List.ToArray()
                End SyncLock
            End Get
        End Property

        Public Function [GetEnumerator]() As NodeEnumerator
            Return New NodeEnumerator(All)
        End Function

        ' ---- sorting ----

        Private Function SortOrder() As SortType
            If m_Override IsNot Nothing AndAlso m_Override.Sort <> SortType.Default Then Return m_Override.Sort
            If OwnerNode IsNot Nothing Then Return OwnerNode.Override.Sort
            For Each tree In Views
                If tree.Override IsNot Nothing Then Return tree.Override.Sort
            Next
            Return SortType.Default
        End Function

        Private Function Compare(ByVal a As UltraTreeNode, ByVal b As UltraTreeNode, ByVal order As SortType) As Integer
            Dim r = String.Compare(a.Text, b.Text, StringComparison.CurrentCultureIgnoreCase)
            Return If(order = SortType.Descending, -r, r)
        End Function

        ' Where a node goes: at the end, or after its equals in a sorted collection (lock held).
        Private Function SortedIndex(ByVal node As UltraTreeNode) As Integer
            Dim order = SortOrder()
            If order <> SortType.Ascending AndAlso order <> SortType.Descending Then Return List.Count
            Dim i = List.Count
            While i > 0 AndAlso Compare(DirectCast(List(i - 1), UltraTreeNode), node, order) > 0
                i -= 1
            End While
            Return i
        End Function

        ' Moves a node whose text changed to its sorted place.
        Friend Sub Reposition(ByVal node As UltraTreeNode)
            Dim moved As Boolean
            SyncLock SyncRoot
                Dim order = SortOrder()
                If order <> SortType.Ascending AndAlso order <> SortType.Descending Then Return
                Dim old = List.IndexOf(node)
                If old < 0 Then Return
                List.RemoveAt(old)
                Dim index = SortedIndex(node)
                List.Insert(index, node)
                moved = (index <> old)
            End SyncLock
            If moved Then Notify(ModelChange.Reordered, Nothing, -1)
        End Sub

        ' Sorts the nodes again after the sort setting changed.
        Friend Sub Resort()
            Dim moved As Boolean
            SyncLock SyncRoot
                Dim order = SortOrder()
                If order <> SortType.Ascending AndAlso order <> SortType.Descending Then Return
                Dim sorted As New List(Of UltraTreeNode)
                For Each n In List
                    Dim node = DirectCast(n, UltraTreeNode)
                    Dim i = sorted.Count
                    While i > 0 AndAlso Compare(sorted(i - 1), node, order) > 0
                        i -= 1
                    End While
                    sorted.Insert(i, node)
                Next
                For i = 0 To sorted.Count - 1
                    If sorted(i) IsNot List(i) Then moved = True
                    List(i) = sorted(i)
                Next
            End SyncLock
            If moved Then Notify(ModelChange.Reordered, Nothing, -1)
        End Sub

        Private Sub Notify(ByVal change As ModelChange, ByVal node As UltraTreeNode, ByVal index As Integer)
            For Each tree In UltraTreeNode.ViewsOf(Me)
                tree.ModelChanged(change, Me, node, index)
            Next
        End Sub
    End Class

    Public Class SelectedNodesCollection
        Private ReadOnly m_Tree As UltraTree
        Private m_Items As List(Of UltraTreeNode)

        Friend Sub New(ByVal tree As UltraTree, ByVal items As IEnumerable(Of UltraTreeNode))
            m_Tree = tree
            m_Items = If(items Is Nothing, New List(Of UltraTreeNode), New List(Of UltraTreeNode)(items))
        End Sub

        Friend ReadOnly Property Items As List(Of UltraTreeNode)
            Get
                Return m_Items
            End Get
        End Property

        Friend Sub SetItems(ByVal items As IEnumerable(Of UltraTreeNode))
            m_Items = New List(Of UltraTreeNode)(items)
        End Sub

        Friend Function Contains(ByVal node As UltraTreeNode) As Boolean
            Return m_Items.Contains(node)
        End Function

        ' Unselects all (raising the tree's select events when something was selected).
        Public Sub [Clear]()
            If m_Tree IsNot Nothing Then m_Tree.ClearSelection() Else m_Items.Clear()
        End Sub

        Public ReadOnly Property [Count] As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraTreeNode
            Get
                Return m_Items(index)
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of UltraTreeNode)
            Return New List(Of UltraTreeNode)(m_Items).GetEnumerator()
        End Function
    End Class

    ' Tree-, collection- or node-level settings. Changes are reported to the owner.
    Public Class Override
        Private m_Sort As SortType
        Private m_NodeStyle As NodeStyle
        Private m_SelectionType As SelectType
        Private m_NodeAppearance As Infragistics.Win.Appearance
        Private m_ActiveNodeAppearance As Infragistics.Win.Appearance

        Friend Event Changed As EventHandler

        Public Sub New()
            NodeAppearance = New Infragistics.Win.Appearance()
            ActiveNodeAppearance = New Infragistics.Win.Appearance()
        End Sub

        Public Property [Sort] As SortType
            Get
                Return m_Sort
            End Get
            Set(ByVal value As SortType)
                m_Sort = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [NodeStyle] As NodeStyle
            Get
                Return m_NodeStyle
            End Get
            Set(ByVal value As NodeStyle)
                m_NodeStyle = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [SelectionType] As SelectType
            Get
                Return m_SelectionType
            End Get
            Set(ByVal value As SelectType)
                ' This is only stored and never read, so the tree holds at most one selected node
                ' whatever the setting. Infragistics allows several selected nodes with
                ' SelectType.Extended.
                m_SelectionType = value
            End Set
        End Property

        ' Image = index into the tree's ImageList; BackColor/ForeColor colour the node.
        Public Property [NodeAppearance] As Infragistics.Win.Appearance
            Get
                Return m_NodeAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                If m_NodeAppearance IsNot Nothing Then RemoveHandler m_NodeAppearance.Changed, AddressOf AppearanceChanged
                m_NodeAppearance = If(value, New Infragistics.Win.Appearance())
                AddHandler m_NodeAppearance.Changed, AddressOf AppearanceChanged
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' This is kept and copied by CopyFrom but never applied to the view, so the active node
        ''' shows only the TreeView's own highlight. In Infragistics this appearance styles the
        ''' active node.
        ''' </summary>
        Public Property [ActiveNodeAppearance] As Infragistics.Win.Appearance
            Get
                Return m_ActiveNodeAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_ActiveNodeAppearance = If(value, New Infragistics.Win.Appearance())
            End Set
        End Property

        ' Back to defaults: no sort, no image, no colours.
        Public Sub [Reset]()
            m_Sort = SortType.Default
            m_NodeStyle = NodeStyle.Default
            m_SelectionType = SelectType.Default
            m_ActiveNodeAppearance = New Infragistics.Win.Appearance()
            NodeAppearance = New Infragistics.Win.Appearance()
        End Sub

        Friend Sub CopyFrom(ByVal other As Override)
            m_Sort = other.m_Sort
            m_NodeStyle = other.m_NodeStyle
            m_SelectionType = other.m_SelectionType
            m_ActiveNodeAppearance = other.m_ActiveNodeAppearance.Clone()
            NodeAppearance = other.m_NodeAppearance.Clone()
        End Sub

        Private Sub AppearanceChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class NodeEnumerator
        Private ReadOnly m_Items As Object()
        Private m_Index As Integer = -1

        Friend Sub New(ByVal items As Object())
            m_Items = items
        End Sub

        Public Function [MoveNext]() As Boolean
            m_Index += 1
            Return m_Index < m_Items.Length
        End Function

        Public ReadOnly Property [Current] As UltraTreeNode
            Get
                Return DirectCast(m_Items(m_Index), UltraTreeNode)
            End Get
        End Property
    End Class

    Public Enum SelectType
        [Default]
        [None]
        [Single]
        [Extended]
    End Enum

    Public Enum SortType
        [Default]
        [None]
        [Ascending]
        [Descending]
    End Enum

    Public Enum NodeStyle
        [Default]
        [Standard]
        [CheckBox]
    End Enum

    Public Enum ExpandAllType
        [OnlyNodesWithChildren]
        [Always]
    End Enum

    ''' <summary>
    ''' Carries no data in this stub, so AfterSelect handlers find the new selection only in the
    ''' tree's SelectedNodes. Infragistics' SelectEventArgs exposes it as NewSelections.
    ''' </summary>
    Public Class SelectEventArgs
        Inherits System.EventArgs
    End Class

    Public Class BeforeSelectEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Private ReadOnly m_New As SelectedNodesCollection

        Friend Sub New(ByVal newSelections As SelectedNodesCollection)
            m_New = newSelections
        End Sub

        ' The nodes that will be selected (empty when the selection is being cleared).
        Public ReadOnly Property [NewSelections] As SelectedNodesCollection
            Get
                Return m_New
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Empty in this stub, so AfterLabelEdit handlers are not told which node was edited.
    ''' Infragistics' NodeEventArgs gives that node through its TreeNode property.
    ''' </summary>
    Public Class NodeEventArgs
        Inherits System.EventArgs
    End Class
End Namespace
