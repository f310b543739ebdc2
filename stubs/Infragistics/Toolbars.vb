' Stand-in for Infragistics.Win.UltraWinToolbars (UltraToolbarsManager, its toolbars and tools), which is not
' available here. The manager shows its toolbars as a MenuStrip (the main menu bar) and ToolStrips in the top
' UltraToolbarsDockArea, and popup menus as drop-downs or a ContextMenuStrip. Tools placed in toolbars and
' popups are instances that share the state (SharedProps, Checked, Text, children) of the root tool with the
' same key in the manager's Tools. ToolClick is raised with the root tool for clicks and shortcut keys.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Namespace Global.Infragistics.Win.UltraWinToolbars
    Public Class UltraToolbarsManager
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize, IMessageFilter

        Private m_toolbars As ToolbarsCollection
        Private m_tools As ToolsCollection
        Private ReadOnly m_areas As New List(Of UltraToolbarsDockArea)
        Private ReadOnly m_strips As New Dictionary(Of UltraToolbar, ToolStrip)
        Private ReadOnly m_contextMenus As New Dictionary(Of PopupMenuTool, ContextMenuStrip)
        Private m_initializing As Boolean
        Private m_built As Boolean
        Private m_hooked As Boolean
        Private m_refreshing As Boolean

        Public Sub New()
            m_toolbars = New ToolbarsCollection(Me)
            m_tools = New ToolsCollection(Me, Nothing)
        End Sub
        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Event ToolClick As EventHandler(Of ToolClickEventArgs)
        Public Event ToolKeyPress As EventHandler(Of ToolKeyPressEventArgs)
        Public Event BeforeToolDropdown As EventHandler(Of BeforeToolDropdownEventArgs)
        Public Event BeforeToolEnterEditMode As EventHandler(Of BeforeToolEnterEditModeEventArgs)
        Public Event AfterToolExitEditMode As EventHandler(Of AfterToolExitEditModeEventArgs)
        Public Property [DesignerFlags] As Integer
        Public Property [DockWithinContainer] As System.Windows.Forms.Control
        Public Property [DockWithinContainerBaseType] As System.Type
        Public Property [ShowFullMenusDelay] As Integer
        Public ReadOnly Property [Toolbars] As ToolbarsCollection
            Get
                Return m_toolbars
            End Get
        End Property
        Public ReadOnly Property [Tools] As ToolsCollection
            Get
                Return m_tools
            End Get
        End Property

        ' The layout is this library's own XML: the visibility and row of each toolbar. Tools are not touched,
        ' so the designer tools and the popups built at run time stay. A file in any other format throws.
        Public Sub [LoadFromXml](ByVal stream As System.IO.Stream)
            Dim doc As New System.Xml.XmlDocument()
            doc.Load(stream)
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> "ToolbarsLayout" Then
                Throw New FormatException("The toolbar layout is not in the format this toolbars manager saves.")
            End If
            For Each node As System.Xml.XmlNode In doc.DocumentElement.SelectNodes("Toolbar")
                Dim el As System.Xml.XmlElement = DirectCast(node, System.Xml.XmlElement)
                Dim tb As UltraToolbar = m_toolbars.Find(el.GetAttribute("Key"))
                If tb Is Nothing Then Continue For
                Dim row As Integer
                If Integer.TryParse(el.GetAttribute("DockedRow"), row) Then tb.DockedRow = row
                tb.Visible = (el.GetAttribute("Visible") <> "False")
            Next
            LayoutAreas()
        End Sub
        ''' <summary>
        ''' saveUserCustomizations is never read in this stub, and only each toolbar's key,
        ''' visibility and row are written; the library's SaveAsXml writes the whole toolbars
        ''' layout, its tools included, and adds the user's customizations when the argument is
        ''' true.
        ''' </summary>
        Public Sub [SaveAsXml](ByVal stream As System.IO.Stream, ByVal saveUserCustomizations As Boolean)
            Dim settings As New System.Xml.XmlWriterSettings()
            settings.Indent = True
            settings.CloseOutput = False
            Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
                w.WriteStartElement("ToolbarsLayout")
                For Each tb As UltraToolbar In m_toolbars
                    w.WriteStartElement("Toolbar")
                    w.WriteAttributeString("Key", tb.Key)
                    w.WriteAttributeString("Visible", tb.Visible.ToString())
                    w.WriteAttributeString("DockedRow", tb.DockedRow.ToString())
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End Using
        End Sub
        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
            m_initializing = True
        End Sub
        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
            m_initializing = False
            ' Tie every designer instance to the root tool with its key.
            For Each tb As UltraToolbar In m_toolbars
                LinkInstances(tb.NonInheritedTools)
            Next
            For Each t As ToolBase In m_tools
                Dim p As PopupMenuTool = TryCast(t, PopupMenuTool)
                If p IsNot Nothing Then LinkInstances(p.Tools)
            Next
            BuildToolbars()
            ' Shortcut keys and the text box colour need application hooks; a manager without such tools
            ' (an empty one) adds none.
            Dim needed As Boolean = False
            For Each t As ToolBase In m_tools
                If t.SharedProps.Shortcut <> Shortcut.None OrElse TypeOf t Is TextBoxTool Then needed = True
            Next
            If needed AndAlso Not m_hooked Then
                m_hooked = True
                Application.AddMessageFilter(Me)
                AddHandler Application.Idle, AddressOf OnIdle
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If m_hooked Then
                    m_hooked = False
                    Application.RemoveMessageFilter(Me)
                    RemoveHandler Application.Idle, AddressOf OnIdle
                End If
                For Each cm As ContextMenuStrip In m_contextMenus.Values
                    cm.Dispose()
                Next
                m_contextMenus.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend ReadOnly Property IsReady As Boolean
            Get
                Return m_built AndAlso Not m_initializing
            End Get
        End Property

        ' The root tool for a key, or Nothing.
        Friend Function RootFor(ByVal key As String) As ToolBase
            Return m_tools.Find(key)
        End Function

        Friend Sub LinkInstances(ByVal tools As ToolsCollection)
            For Each t As ToolBase In tools
                If t.m_manager Is Nothing Then
                    Dim root As ToolBase = m_tools.Find(t.Key)
                    If root IsNot Nothing AndAlso root IsNot t Then t.m_root = root
                End If
            Next
        End Sub

        Friend Sub RegisterArea(ByVal area As UltraToolbarsDockArea)
            If Not m_areas.Contains(area) Then m_areas.Add(area)
            If m_built Then BuildToolbars()
        End Sub

        Private Function TopArea() As UltraToolbarsDockArea
            For Each a As UltraToolbarsDockArea In m_areas
                If a.DockedPosition = DockedPosition.Top Then Return a
            Next
            Return Nothing
        End Function

        ' Builds one strip per toolbar, ordered by DockedRow, in the top dock area.
        Friend Sub BuildToolbars()
            m_built = True
            Dim area As UltraToolbarsDockArea = TopArea()
            If area Is Nothing Then Return
            For Each s As ToolStrip In m_strips.Values
                area.Controls.Remove(s)
                s.Dispose()
            Next
            m_strips.Clear()
            For Each tb As UltraToolbar In m_toolbars
                Dim strip As ToolStrip
                If tb.IsMainMenuBar Then strip = New MenuStrip() Else strip = New ToolStrip()
                strip.GripStyle = ToolStripGripStyle.Hidden
                ' As on Windows, a menu bar has no overflow button: its tools stay on the bar.
                If tb.IsMainMenuBar Then strip.CanOverflow = False
                strip.AutoSize = False
                strip.Dock = DockStyle.None
                strip.Text = tb.Text
                FillToolbar(strip, tb)
                strip.Visible = tb.Visible
                m_strips(tb) = strip
                area.Controls.Add(strip)
            Next
            RefreshItems()
            LayoutAreas()
        End Sub

        Friend Sub RebuildToolbar(ByVal tb As UltraToolbar)
            Dim strip As ToolStrip = Nothing
            If Not m_strips.TryGetValue(tb, strip) Then Return
            strip.Items.Clear()
            FillToolbar(strip, tb)
            RefreshItems()
            LayoutAreas()
        End Sub

        Private Sub FillToolbar(ByVal strip As ToolStrip, ByVal tb As UltraToolbar)
            ' Tools after a Spring label are pushed to the right edge (right-aligned items are laid out from
            ' the right, so they are added in reverse order).
            Dim rightItems As New List(Of ToolStripItem)
            Dim sprung As Boolean = False
            For Each inst As ToolBase In tb.NonInheritedTools
                Dim root As ToolBase = inst.RootTool
                If TypeOf root Is LabelTool AndAlso root.SharedProps.Spring Then
                    sprung = True
                    Continue For
                End If
                Dim items As New List(Of ToolStripItem)
                If inst.InstanceProps.IsFirstInGroup AndAlso (strip.Items.Count > 0 OrElse rightItems.Count > 0) Then
                    items.Add(MakeSeparator(root))
                End If
                items.Add(CreateItem(inst, True, tb.IsMainMenuBar))
                If sprung Then
                    For Each it As ToolStripItem In items
                        it.Alignment = ToolStripItemAlignment.Right
                        rightItems.Insert(0, it)
                    Next
                Else
                    For Each it As ToolStripItem In items
                        strip.Items.Add(it)
                    Next
                End If
            Next
            For Each it As ToolStripItem In rightItems
                strip.Items.Add(it)
            Next
        End Sub

        Private Function MakeSeparator(ByVal root As ToolBase) As ToolStripSeparator
            Dim sep As New ToolStripSeparator()
            sep.Tag = root
            Return sep
        End Function

        ' One WinForms item for a tool instance; its Tag is the root tool that holds the state.
        Private Function CreateItem(ByVal inst As ToolBase, ByVal onToolbar As Boolean, ByVal onMenuBar As Boolean) As ToolStripItem
            Dim root As ToolBase = inst.RootTool
            Dim item As ToolStripItem
            If TypeOf root Is PopupMenuTool Then
                Dim dd As ToolStripDropDownItem
                If onToolbar AndAlso Not onMenuBar Then dd = New ToolStripDropDownButton() Else dd = New ToolStripMenuItem()
                FillDropDown(dd.DropDownItems, DirectCast(root, PopupMenuTool), 0)
                AddHandler dd.DropDownOpening, AddressOf OnDropDownOpening
                item = dd
            ElseIf TypeOf root Is TextBoxTool Then
                Dim tbox As New ToolTextBox()
                tbox.AutoSize = False
                AddHandler tbox.Enter, AddressOf OnEditEnter
                AddHandler tbox.Leave, AddressOf OnEditLeave
                AddHandler tbox.KeyPress, AddressOf OnEditKeyPress
                AddHandler tbox.TextChanged, AddressOf OnEditTextChanged
                item = tbox
            ElseIf TypeOf root Is LabelTool Then
                item = New ToolStripLabel()
            ElseIf onToolbar Then
                item = New ToolStripButton()
                AddHandler item.Click, AddressOf OnItemClick
            Else
                item = New ToolStripMenuItem()
                AddHandler item.Click, AddressOf OnItemClick
            End If
            item.Tag = root
            item.Name = root.Key
            Return item
        End Function

        Private Sub FillDropDown(ByVal items As ToolStripItemCollection, ByVal popup As PopupMenuTool, ByVal depth As Integer)
            items.Clear()
            If depth > 8 Then Return
            For Each inst As ToolBase In popup.RootPopup.Tools
                If inst.InstanceProps.IsFirstInGroup AndAlso items.Count > 0 Then items.Add(MakeSeparator(inst.RootTool))
                Dim item As ToolStripItem
                If TypeOf inst.RootTool Is PopupMenuTool Then
                    Dim mi As New ToolStripMenuItem()
                    mi.Tag = inst.RootTool
                    mi.Name = inst.Key
                    FillDropDown(mi.DropDownItems, DirectCast(inst.RootTool, PopupMenuTool), depth + 1)
                    AddHandler mi.DropDownOpening, AddressOf OnDropDownOpening
                    item = mi
                Else
                    item = CreateItem(inst, False, False)
                End If
                items.Add(item)
            Next
        End Sub

        ' Pushes the state of the root tools (or of one) to the items that show them.
        Friend Sub RefreshItems(Optional ByVal only As ToolBase = Nothing)
            If m_refreshing Then Return
            m_refreshing = True
            Try
                For Each s As ToolStrip In m_strips.Values
                    ApplyAll(s.Items, only)
                Next
                For Each cm As ContextMenuStrip In m_contextMenus.Values
                    ApplyAll(cm.Items, only)
                Next
            Finally
                m_refreshing = False
            End Try
        End Sub

        Private Sub ApplyAll(ByVal items As ToolStripItemCollection, Optional ByVal only As ToolBase = Nothing)
            For Each item As ToolStripItem In items
                If only Is Nothing OrElse item.Tag Is only Then ApplyState(item)
                Dim dd As ToolStripDropDownItem = TryCast(item, ToolStripDropDownItem)
                If dd IsNot Nothing Then ApplyAll(dd.DropDownItems, only)
            Next
        End Sub

        Private Sub ApplyState(ByVal item As ToolStripItem)
            Dim root As ToolBase = TryCast(item.Tag, ToolBase)
            If root Is Nothing Then Return
            Dim sp As SharedProps = root.SharedProps
            item.Available = sp.Visible
            If TypeOf item Is ToolStripSeparator Then Return
            item.Enabled = sp.Enabled
            Dim caption As String = If(sp.Caption, "")
            Dim img As Image = sp.SmallImage()
            If TypeOf item Is ToolStripTextBox Then
                Dim tbox As ToolStripTextBox = DirectCast(item, ToolStripTextBox)
                Dim box As ToolTextBox = TryCast(tbox, ToolTextBox)
                If box IsNot Nothing AndAlso sp.Width > 0 AndAlso box.DesiredWidth <> sp.Width Then
                    box.DesiredWidth = sp.Width
                    box.Width = sp.Width
                End If
                item.ToolTipText = caption.Replace("&&", "&")
                SyncEditor(tbox)
                Return
            End If
            If TypeOf item Is ToolStripLabel AndAlso Not TypeOf item Is ToolStripButton Then
                item.Text = caption
                Dim app As Infragistics.Win.Appearance = If(sp.AppearancesSmall.Appearance, sp.AppearancesLarge.Appearance)
                If app IsNot Nothing AndAlso Not app.ForeColor.IsEmpty Then item.ForeColor = app.ForeColor
                Return
            End If
            item.Text = caption
            item.Image = img
            If TypeOf item Is ToolStripButton OrElse TypeOf item Is ToolStripDropDownButton Then
                ' On a toolbar a tool with an image shows the image only, with its caption as tool tip.
                If img IsNot Nothing Then item.DisplayStyle = ToolStripItemDisplayStyle.Image Else item.DisplayStyle = ToolStripItemDisplayStyle.Text
                item.ToolTipText = caption.Replace("&&", "&").Replace("&", "")
            End If
            Dim state As StateButtonTool = TryCast(root, StateButtonTool)
            If state IsNot Nothing Then
                If TypeOf item Is ToolStripButton Then DirectCast(item, ToolStripButton).Checked = state.Checked
                If TypeOf item Is ToolStripMenuItem Then DirectCast(item, ToolStripMenuItem).Checked = state.Checked
            End If
            Dim mi As ToolStripMenuItem = TryCast(item, ToolStripMenuItem)
            If mi IsNot Nothing AndAlso sp.Shortcut <> Shortcut.None Then
                mi.ShortcutKeyDisplayString = New KeysConverter().ConvertToString(CType(CInt(sp.Shortcut), Keys))
            End If
        End Sub

        Private Sub SyncEditor(ByVal tbox As ToolStripTextBox)
            Dim tool As TextBoxTool = TryCast(tbox.Tag, TextBoxTool)
            If tool Is Nothing Then Return
            If tbox.Text <> If(tool.Text, "") Then tbox.Text = If(tool.Text, "")
            Dim fore As Color = tool.EditAppearance.ForeColor
            If fore.IsEmpty Then fore = SystemColors.WindowText
            If tbox.ForeColor <> fore Then tbox.ForeColor = fore
        End Sub

        ' The program changes the search box colour through EditAppearance, which has no change event.
        Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
            For Each s As ToolStrip In m_strips.Values
                For Each item As ToolStripItem In s.Items
                    If TypeOf item Is ToolStripTextBox Then SyncEditor(DirectCast(item, ToolStripTextBox))
                Next
            Next
        End Sub

        Friend Sub TextChangedInCode(ByVal tool As TextBoxTool)
            For Each s As ToolStrip In m_strips.Values
                For Each item As ToolStripItem In s.Items
                    If TypeOf item Is ToolStripTextBox AndAlso item.Tag Is tool Then SyncEditor(DirectCast(item, ToolStripTextBox))
                Next
            Next
        End Sub

        Friend Sub LayoutAreas()
            For Each a As UltraToolbarsDockArea In m_areas
                a.PerformLayout()
            Next
        End Sub

        ' The strips of the toolbars shown in an area, top to bottom, for its layout.
        Friend Function StripsFor(ByVal area As UltraToolbarsDockArea) As List(Of ToolStrip)
            Dim list As New List(Of ToolStrip)
            If area IsNot TopArea() Then Return list
            Dim bars As New List(Of UltraToolbar)
            For Each tb As UltraToolbar In m_toolbars
                If tb.Visible AndAlso m_strips.ContainsKey(tb) Then bars.Add(tb)
            Next
            bars.Sort(Function(a, b) If(a.DockedRow <> b.DockedRow, a.DockedRow.CompareTo(b.DockedRow), a.DockedColumn.CompareTo(b.DockedColumn)))
            For Each tb As UltraToolbar In bars
                list.Add(m_strips(tb))
            Next
            Return list
        End Function

        Friend Sub ToolbarVisibleChanged(ByVal tb As UltraToolbar)
            Dim strip As ToolStrip = Nothing
            If m_strips.TryGetValue(tb, strip) Then strip.Visible = tb.Visible
            LayoutAreas()
        End Sub

        Friend Sub ToolsChanged(ByVal owner As Object)
            If Not IsReady Then Return
            Dim tb As UltraToolbar = TryCast(owner, UltraToolbar)
            If tb IsNot Nothing Then RebuildToolbar(tb)
        End Sub

        ' A root tool was removed: its instances go from every toolbar and popup too.
        Friend Sub RemoveInstances(ByVal key As String)
            For Each tb As UltraToolbar In m_toolbars
                tb.NonInheritedTools.RemoveKey(key)
            Next
            For Each t As ToolBase In m_tools
                Dim p As PopupMenuTool = TryCast(t, PopupMenuTool)
                If p IsNot Nothing Then p.Tools.RemoveKey(key)
            Next
        End Sub

        Private Sub OnDropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
            Dim dd As ToolStripDropDownItem = DirectCast(sender, ToolStripDropDownItem)
            Dim popup As PopupMenuTool = TryCast(dd.Tag, PopupMenuTool)
            If popup Is Nothing Then Return
            Dim args As New BeforeToolDropdownEventArgs(popup)
            RaiseEvent BeforeToolDropdown(Me, args)
            ' Rebuilt on every opening, so tools added or removed since show; a cancelled menu stays shut.
            FillDropDown(dd.DropDownItems, popup, 0)
            If args.Cancel Then dd.DropDownItems.Clear()
            RefreshItems()
            ApplyAll(dd.DropDownItems)
        End Sub

        Private Sub OnItemClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim root As ToolBase = TryCast(DirectCast(sender, ToolStripItem).Tag, ToolBase)
            If root IsNot Nothing Then ActivateTool(root)
        End Sub

        ' A click or shortcut: a state button toggles (its Checked setter raises ToolClick), others raise it.
        Friend Sub ActivateTool(ByVal root As ToolBase)
            Dim state As StateButtonTool = TryCast(root, StateButtonTool)
            If state IsNot Nothing Then
                state.Checked = Not state.Checked
            Else
                RaiseToolClick(root)
            End If
        End Sub

        Friend Sub RaiseToolClick(ByVal tool As ToolBase)
            RaiseEvent ToolClick(Me, New ToolClickEventArgs(tool))
        End Sub

        Private Sub OnEditEnter(ByVal sender As Object, ByVal e As EventArgs)
            Dim tool As ToolBase = TryCast(DirectCast(sender, ToolStripItem).Tag, ToolBase)
            If tool Is Nothing Then Return
            ' Cancel on these arguments is never read here, so the text box always takes the focus
            ' and edits; in the library a cancelled BeforeToolEnterEditMode keeps the tool out of
            ' edit mode.
            RaiseEvent BeforeToolEnterEditMode(Me, New BeforeToolEnterEditModeEventArgs(tool))
            SyncEditor(DirectCast(sender, ToolStripTextBox))
        End Sub

        Private Sub OnEditLeave(ByVal sender As Object, ByVal e As EventArgs)
            Dim tool As ToolBase = TryCast(DirectCast(sender, ToolStripItem).Tag, ToolBase)
            If tool Is Nothing Then Return
            RaiseEvent AfterToolExitEditMode(Me, New AfterToolExitEditModeEventArgs(tool))
            SyncEditor(DirectCast(sender, ToolStripTextBox))
        End Sub

        Private Sub OnEditKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            Dim tool As ToolBase = TryCast(DirectCast(sender, ToolStripItem).Tag, ToolBase)
            If tool Is Nothing Then Return
            Dim args As New ToolKeyPressEventArgs(tool, e.KeyChar)
            RaiseEvent ToolKeyPress(Me, args)
            If args.Handled Then e.Handled = True
        End Sub

        Private Sub OnEditTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim tbox As ToolStripTextBox = DirectCast(sender, ToolStripTextBox)
            Dim tool As TextBoxTool = TryCast(tbox.Tag, TextBoxTool)
            If tool IsNot Nothing Then tool.SetTextFromEditor(tbox.Text)
        End Sub

        ' Shows a popup as a context menu at a screen point and returns at once.
        Friend Sub ShowPopup(ByVal popup As PopupMenuTool, ByVal location As Point)
            Dim args As New BeforeToolDropdownEventArgs(popup)
            RaiseEvent BeforeToolDropdown(Me, args)
            If args.Cancel Then Return
            Dim cm As ContextMenuStrip = Nothing
            If Not m_contextMenus.TryGetValue(popup, cm) Then
                cm = New ContextMenuStrip()
                m_contextMenus(popup) = cm
            End If
            FillDropDown(cm.Items, popup, 0)
            RefreshItems()
            cm.Show(location)
        End Sub

        ' Shortcut keys of the tools work anywhere in the form that holds the toolbars; the usual editing
        ' keys stay with a text box that has the focus.
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Const WM_KEYDOWN As Integer = &H100
            Const WM_SYSKEYDOWN As Integer = &H104
            If m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN Then Return False
            If Not IsReady OrElse DockWithinContainer Is Nothing Then Return False
            Dim target As Control = Control.FromChildHandle(m.HWnd)
            If target Is Nothing Then Return False
            Dim form As Form = DockWithinContainer.FindForm()
            If form Is Nothing OrElse target.FindForm() IsNot form OrElse Not form.Enabled Then Return False
            Dim keyData As Keys = CType(CInt(m.WParam.ToInt64() And &HFFFF), Keys) Or Control.ModifierKeys
            If TypeOf target Is TextBoxBase OrElse TypeOf target.Parent Is ToolStrip Then
                Select Case keyData
                    Case Keys.Control Or Keys.C, Keys.Control Or Keys.V, Keys.Control Or Keys.X, Keys.Control Or Keys.A, Keys.Control Or Keys.Z
                        Return False
                End Select
            End If
            For Each t As ToolBase In m_tools
                Dim sp As SharedProps = t.SharedProps
                If sp.Shortcut <> Shortcut.None AndAlso CInt(sp.Shortcut) = CInt(keyData) AndAlso sp.Enabled Then
                    ActivateTool(t)
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

    ' A toolbar text box as wide as its tool's SharedProps.Width (the strip lays items out at their
    ' preferred size).
    Friend Class ToolTextBox
        Inherits ToolStripTextBox
        Friend DesiredWidth As Integer
        Public Overrides Function GetPreferredSize(ByVal constrainingSize As Size) As Size
            Dim size As Size = MyBase.GetPreferredSize(constrainingSize)
            If DesiredWidth > 0 Then size.Width = DesiredWidth
            Return size
        End Function
    End Class

    Public Class ToolbarsCollection
        Implements IEnumerable
        Private ReadOnly m_owner As UltraToolbarsManager
        Private ReadOnly m_list As New List(Of UltraToolbar)
        Friend Sub New(ByVal owner As UltraToolbarsManager)
            m_owner = owner
        End Sub
        Public Sub [AddRange](ByVal toolbars As UltraToolbar())
            For Each tb As UltraToolbar In toolbars
                tb.m_manager = m_owner
                m_list.Add(tb)
            Next
            If m_owner.IsReady Then m_owner.BuildToolbars()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property
        Friend Function Find(ByVal key As String) As UltraToolbar
            For Each tb As UltraToolbar In m_list
                If String.Equals(tb.Key, key, StringComparison.OrdinalIgnoreCase) Then Return tb
            Next
            Return Nothing
        End Function
        Default Public ReadOnly Property [Item](ByVal key As String) As UltraToolbar
            Get
                Dim tb As UltraToolbar = Find(key)
                If tb Is Nothing Then Throw New ArgumentException("No toolbar has the key '" & key & "'.", NameOf(key))
                Return tb
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraToolbar
            Get
                Return m_list(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.ToArray().GetEnumerator()
        End Function
    End Class

    ' The tools of the manager (root tools), of a toolbar or of a popup menu (instances or roots).
    Public Class ToolsCollection
        Implements IEnumerable
        Private ReadOnly m_manager As UltraToolbarsManager
        Private ReadOnly m_owner As Object
        Private ReadOnly m_list As New List(Of ToolBase)
        ' ownerManager is set only for the manager's own (root) collection.
        Friend Sub New(ByVal ownerManager As UltraToolbarsManager, ByVal owner As Object)
            m_manager = ownerManager
            m_owner = owner
        End Sub
        Private ReadOnly Property Manager As UltraToolbarsManager
            Get
                If m_manager IsNot Nothing Then Return m_manager
                Dim tb As UltraToolbar = TryCast(m_owner, UltraToolbar)
                If tb IsNot Nothing Then Return tb.m_manager
                Dim p As ToolBase = TryCast(m_owner, ToolBase)
                If p IsNot Nothing Then Return p.ToolbarsManager
                Return Nothing
            End Get
        End Property
        Public Function [Add](ByVal tool As ToolBase) As ToolBase
            If tool Is Nothing Then Throw New ArgumentNullException(NameOf(tool))
            If m_manager IsNot Nothing Then
                If Find(tool.Key) IsNot Nothing Then Throw New ArgumentException("A tool with the key '" & tool.Key & "' already exists.", NameOf(tool))
                tool.m_manager = m_manager
                tool.m_root = Nothing
            Else
                Dim mgr As UltraToolbarsManager = Manager
                If mgr IsNot Nothing AndAlso tool.m_manager Is Nothing Then
                    Dim root As ToolBase = mgr.RootFor(tool.Key)
                    If root IsNot Nothing AndAlso root IsNot tool Then tool.m_root = root
                End If
            End If
            m_list.Add(tool)
            Dim m As UltraToolbarsManager = Manager
            If m IsNot Nothing Then m.ToolsChanged(m_owner)
            Return tool
        End Function
        Public Sub [AddRange](ByVal tools As ToolBase())
            For Each t As ToolBase In tools
                Add(t)
            Next
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property
        Friend Function Find(ByVal key As String) As ToolBase
            For Each t As ToolBase In m_list
                If String.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase) Then Return t
            Next
            Return Nothing
        End Function
        Public Function Exists(ByVal key As String) As Boolean
            Return Find(key) IsNot Nothing
        End Function
        Default Public ReadOnly Property [Item](ByVal key As String) As ToolBase
            Get
                Dim t As ToolBase = Find(key)
                If t Is Nothing Then Throw New ArgumentException("No tool has the key '" & key & "'.", NameOf(key))
                Return t
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As ToolBase
            Get
                Return m_list(index)
            End Get
        End Property
        ' Removing a root tool from the manager also removes its instances from toolbars and popups.
        Public Sub Remove(ByVal tool As ToolBase)
            If tool Is Nothing Then Return
            ' An instance in a toolbar or popup may be a different object with the tool's key.
            If Not m_list.Remove(tool) Then
                Dim same As ToolBase = If(m_manager Is Nothing, Find(tool.Key), Nothing)
                If same Is Nothing Then Return
                m_list.Remove(same)
            End If
            Dim m As UltraToolbarsManager = Manager
            If m_manager IsNot Nothing Then m_manager.RemoveInstances(tool.Key)
            If m IsNot Nothing Then m.ToolsChanged(m_owner)
        End Sub
        Public Sub Clear()
            For Each t As ToolBase In m_list.ToArray()
                Remove(t)
            Next
        End Sub
        Friend Sub RemoveKey(ByVal key As String)
            Dim n As Integer = m_list.RemoveAll(Function(t) String.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase))
            If n > 0 AndAlso Manager IsNot Nothing Then Manager.ToolsChanged(m_owner)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.ToArray().GetEnumerator()
        End Function
    End Class

    ' A dock area of the form; its DockedPosition docks it. The top area shows the manager's toolbars.
    Public Class UltraToolbarsDockArea
        Inherits System.Windows.Forms.Control
        Private m_position As DockedPosition
        Private m_manager As UltraToolbarsManager
        Public Sub New()
            DockedPosition = DockedPosition.Top
        End Sub
        Public Property [DockedPosition] As DockedPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As DockedPosition)
                m_position = value
                Select Case value
                    Case DockedPosition.Top : Dock = DockStyle.Top
                    Case DockedPosition.Bottom : Dock = DockStyle.Bottom
                    Case DockedPosition.Left : Dock = DockStyle.Left
                    Case DockedPosition.Right : Dock = DockStyle.Right
                    Case Else : Dock = DockStyle.None
                End Select
            End Set
        End Property
        Public Property [ToolbarsManager] As UltraToolbarsManager
            Get
                Return m_manager
            End Get
            Set(ByVal value As UltraToolbarsManager)
                m_manager = value
                If value IsNot Nothing Then value.RegisterArea(Me)
            End Set
        End Property
        ' Stacks the visible toolbars and sizes the area to them (zero when it shows none).
        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If m_manager Is Nothing Then Return
            Dim y As Integer = 0
            For Each s As ToolStrip In m_manager.StripsFor(Me)
                Dim h As Integer = StripHeight(s)
                s.SetBounds(0, y, Width, h)
                y += h
            Next
            If (Dock = DockStyle.Top OrElse Dock = DockStyle.Bottom) AndAlso Height <> y Then Height = y
            ' The left and right areas are held at zero width because StripsFor gives strips only
            ' to the top area; in the library toolbars can dock in the bottom, left and right
            ' areas as well.
            If (Dock = DockStyle.Left OrElse Dock = DockStyle.Right) AndAlso Width <> 0 Then Width = 0
        End Sub
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            PerformLayout()
        End Sub
        ' One row: the tallest shown item plus the strip's padding.
        Private Shared Function StripHeight(ByVal s As ToolStrip) As Integer
            Dim h As Integer = 0
            For Each item As ToolStripItem In s.Items
                If item.Available Then h = Math.Max(h, item.GetPreferredSize(Size.Empty).Height + item.Margin.Vertical)
            Next
            Return Math.Max(h, 16) + s.Padding.Vertical + 2
        End Function
    End Class

    Public Class UltraToolbar
        Inherits Infragistics.Shared.KeyedSubObjectBase
        Friend m_manager As UltraToolbarsManager
        Private ReadOnly m_tools As ToolsCollection
        Private ReadOnly m_settings As New ToolbarSettings()
        Private m_visible As Boolean = True
        Public Sub New(ByVal key As String)
            Me.Key = key
            m_tools = New ToolsCollection(Nothing, Me)
        End Sub
        Public Property [DockedColumn] As Integer
        Public Property [DockedRow] As Integer
        ''' <summary>
        ''' FloatingLocation and FloatingSize are only stored in this stub and no toolbar ever
        ''' floats; in the library they place and size a toolbar while it floats.
        ''' </summary>
        Public Property [FloatingLocation] As System.Drawing.Point
        Public Property [FloatingSize] As System.Drawing.Size
        Public Property [IsMainMenuBar] As Boolean
        Public ReadOnly Property [NonInheritedTools] As ToolsCollection
            Get
                Return m_tools
            End Get
        End Property
        Public ReadOnly Property [Settings] As ToolbarSettings
            Get
                Return m_settings
            End Get
        End Property
        Public Property [Text] As String
        Public Property [Visible] As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                If m_visible = value Then Return
                m_visible = value
                If m_manager IsNot Nothing Then m_manager.ToolbarVisibleChanged(Me)
            End Set
        End Property
    End Class
    Public Class ToolbarSettings
        ''' <summary>
        ''' AllowCustomize is only stored here and nothing reads it; in the library it allows or
        ''' bars the user's customizing of that toolbar.
        ''' </summary>
        Public Property [AllowCustomize] As Infragistics.Win.DefaultableBoolean
    End Class

    ' A tool. Root tools live in the manager's Tools; an instance (a designer copy in a toolbar or popup)
    ' hands SharedProps and its state to the root with the same key.
    Public MustInherit Class ToolBase
        Inherits Infragistics.Shared.KeyedSubObjectBase
        Friend m_manager As UltraToolbarsManager
        Friend m_root As ToolBase
        Private ReadOnly m_instanceProps As New InstanceProps()
        Private ReadOnly m_sharedProps As SharedProps
        Protected Sub New(ByVal key As String)
            Me.Key = key
            m_sharedProps = New SharedProps(Me)
        End Sub
        Friend ReadOnly Property RootTool As ToolBase
            Get
                If m_root IsNot Nothing Then Return m_root
                Return Me
            End Get
        End Property
        Public ReadOnly Property [InstanceProps] As InstanceProps
            Get
                Return m_instanceProps
            End Get
        End Property
        Public ReadOnly Property [SharedProps] As SharedProps
            Get
                If m_root IsNot Nothing Then Return m_root.SharedProps
                Return m_sharedProps
            End Get
        End Property
        Public ReadOnly Property [ToolbarsManager] As UltraToolbarsManager
            Get
                If m_root IsNot Nothing Then Return m_root.ToolbarsManager
                Return m_manager
            End Get
        End Property
        Friend Sub StateChanged()
            Dim m As UltraToolbarsManager = ToolbarsManager
            If m IsNot Nothing AndAlso m.IsReady Then m.RefreshItems(RootTool)
        End Sub
    End Class
    Public Class InstanceProps
        Public Property [IsFirstInGroup] As Boolean
    End Class
    ' State shared by every instance of a key; a change shows at once wherever the tool is shown.
    Public Class SharedProps
        Private ReadOnly m_owner As ToolBase
        Private ReadOnly m_small As New AppearancesHolder()
        Private ReadOnly m_large As New AppearancesHolder()
        Private m_caption As String
        Private m_enabled As Boolean = True
        Private m_visible As Boolean = True
        Private m_shortcut As Shortcut = Shortcut.None
        Private m_width As Integer
        Friend Sub New(ByVal owner As ToolBase)
            m_owner = owner
        End Sub
        Public ReadOnly Property [AppearancesSmall] As AppearancesHolder
            Get
                Return m_small
            End Get
        End Property
        Public ReadOnly Property [AppearancesLarge] As AppearancesHolder
            Get
                Return m_large
            End Get
        End Property
        Public Property [Caption] As String
            Get
                Return m_caption
            End Get
            Set(ByVal value As String)
                m_caption = value
                m_owner.StateChanged()
            End Set
        End Property
        Public Property [Category] As String
        Public Property [Enabled] As Boolean
            Get
                Return m_enabled
            End Get
            Set(ByVal value As Boolean)
                m_enabled = value
                m_owner.StateChanged()
            End Set
        End Property
        Public Property [Shortcut] As System.Windows.Forms.Shortcut
            Get
                Return m_shortcut
            End Get
            Set(ByVal value As System.Windows.Forms.Shortcut)
                m_shortcut = value
                m_owner.StateChanged()
            End Set
        End Property
        Public Property [Spring] As Boolean
        Public Property [Visible] As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
                m_owner.StateChanged()
            End Set
        End Property
        Public Property [Width] As Integer
            Get
                Return m_width
            End Get
            Set(ByVal value As Integer)
                m_width = value
                m_owner.StateChanged()
            End Set
        End Property
        ' The image shown for the tool: the small appearance's, else the large one's.
        Friend Function SmallImage() As Image
            Dim img As Image = Nothing
            If m_small.Appearance IsNot Nothing Then img = TryCast(m_small.Appearance.Image, Image)
            If img Is Nothing AndAlso m_large.Appearance IsNot Nothing Then img = TryCast(m_large.Appearance.Image, Image)
            Return img
        End Function
    End Class
    Public Class AppearancesHolder
        Public Property [Appearance] As Infragistics.Win.Appearance
    End Class
    Public Class ButtonTool
        Inherits ToolBase
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
    End Class
    ' A toggle. Checked is one state per key; a click toggles it, and any change of it raises ToolClick.
    Public Class StateButtonTool
        Inherits ToolBase
        Private m_checked As Boolean
        ''' <summary>
        ''' The option set key is kept but never read in this stub, so checking one state button
        ''' leaves the others of its set as they are; in the library the state buttons of one option
        ''' set are exclusive, and checking one unchecks the rest.
        ''' </summary>
        Private m_optionSetKey As String
        Public Sub New(ByVal key As String, ByVal optionSetKey As String)
            MyBase.New(key)
            m_optionSetKey = optionSetKey
        End Sub
        Public Property [Checked] As Boolean
            Get
                Dim root As StateButtonTool = TryCast(m_root, StateButtonTool)
                If root IsNot Nothing Then Return root.Checked
                Return m_checked
            End Get
            Set(ByVal value As Boolean)
                Dim root As StateButtonTool = TryCast(m_root, StateButtonTool)
                If root IsNot Nothing Then
                    root.Checked = value
                    Return
                End If
                If m_checked = value Then Return
                m_checked = value
                Dim m As UltraToolbarsManager = ToolbarsManager
                If m IsNot Nothing AndAlso m.IsReady Then
                    m.RefreshItems(Me)
                    m.RaiseToolClick(Me)
                End If
            End Set
        End Property
        ''' <summary>
        ''' MenuDisplayStyle is only stored here, and ApplyState shows a check mark on a menu item
        ''' whatever it holds; in the library it chooses whether a state button in a menu shows its
        ''' image or a check mark.
        ''' </summary>
        Public Property [MenuDisplayStyle] As StateButtonMenuDisplayStyle
    End Class
    ' A menu. Instances have no children of their own: they show the children of the root popup.
    Public Class PopupMenuTool
        Inherits ToolBase
        Private ReadOnly m_tools As ToolsCollection
        Public Sub New(ByVal key As String)
            MyBase.New(key)
            m_tools = New ToolsCollection(Nothing, Me)
        End Sub
        ''' <summary>
        ''' AllowTearaway is only stored in this stub, so a menu can never be torn off; in the
        ''' library it lets the user drag a popup menu away as a floating toolbar.
        ''' </summary>
        Public Property [AllowTearaway] As Boolean
        Public ReadOnly Property [Tools] As ToolsCollection
            Get
                Return m_tools
            End Get
        End Property
        Friend ReadOnly Property RootPopup As PopupMenuTool
            Get
                Dim root As PopupMenuTool = TryCast(RootTool, PopupMenuTool)
                If root IsNot Nothing Then Return root
                Return Me
            End Get
        End Property
        ' Shows the menu as a context menu at a screen point; returns at once.
        Public Sub [ShowPopup](ByVal location As System.Drawing.Point)
            Dim m As UltraToolbarsManager = ToolbarsManager
            If m Is Nothing Then Throw New InvalidOperationException("The popup menu '" & Key & "' belongs to no toolbars manager.")
            m.ShowPopup(RootPopup, location)
        End Sub
    End Class
    Public Class LabelTool
        Inherits ToolBase
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
    End Class
    ' An editable text box on a toolbar; Text is one value per key.
    Public Class TextBoxTool
        Inherits ToolBase
        Private m_text As String = ""
        Private m_editAppearance As New Infragistics.Win.Appearance()
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
        Public Property [EditAppearance] As Infragistics.Win.Appearance
            Get
                Dim root As TextBoxTool = TryCast(m_root, TextBoxTool)
                If root IsNot Nothing Then Return root.EditAppearance
                Return m_editAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                Dim root As TextBoxTool = TryCast(m_root, TextBoxTool)
                If root IsNot Nothing Then
                    root.EditAppearance = value
                Else
                    m_editAppearance = If(value, New Infragistics.Win.Appearance())
                End If
            End Set
        End Property
        Public Property [Text] As String
            Get
                Dim root As TextBoxTool = TryCast(m_root, TextBoxTool)
                If root IsNot Nothing Then Return root.Text
                Return m_text
            End Get
            Set(ByVal value As String)
                Dim root As TextBoxTool = TryCast(m_root, TextBoxTool)
                If root IsNot Nothing Then
                    root.Text = value
                    Return
                End If
                m_text = If(value, "")
                Dim m As UltraToolbarsManager = ToolbarsManager
                If m IsNot Nothing AndAlso m.IsReady Then m.TextChangedInCode(Me)
            End Set
        End Property
        Friend Sub SetTextFromEditor(ByVal value As String)
            m_text = If(value, "")
        End Sub
    End Class
    Public Enum DockedPosition
        [Top]
        [Bottom]
        [Left]
        [Right]
        [Floating]
    End Enum
    Public Enum StateButtonMenuDisplayStyle
        [Default]
        [DisplayToolImage]
        [DisplayCheckmark]
    End Enum
    Public Class ToolClickEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_tool As ToolBase
        Public Sub New(ByVal tool As ToolBase)
            m_tool = tool
        End Sub
        Public ReadOnly Property [Tool] As ToolBase
            Get
                Return m_tool
            End Get
        End Property
    End Class
    Public Class ToolKeyPressEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_tool As ToolBase
        Private ReadOnly m_keyChar As Char
        Public Sub New(ByVal tool As ToolBase, ByVal keyChar As Char)
            m_tool = tool
            m_keyChar = keyChar
        End Sub
        Public ReadOnly Property [Tool] As ToolBase
            Get
                Return m_tool
            End Get
        End Property
        Public ReadOnly Property [KeyChar] As Char
            Get
                Return m_keyChar
            End Get
        End Property
        Public Property [Handled] As Boolean
    End Class
    Public Class BeforeToolEnterEditModeEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private ReadOnly m_tool As ToolBase
        Public Sub New(ByVal tool As ToolBase)
            m_tool = tool
        End Sub
        Public ReadOnly Property [Tool] As ToolBase
            Get
                Return m_tool
            End Get
        End Property
    End Class
    Public Class BeforeToolDropdownEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private ReadOnly m_tool As ToolBase
        Public Sub New(ByVal tool As ToolBase)
            m_tool = tool
        End Sub
        Public ReadOnly Property [Tool] As ToolBase
            Get
                Return m_tool
            End Get
        End Property
    End Class
    Public Class AfterToolExitEditModeEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_tool As ToolBase
        Public Sub New(ByVal tool As ToolBase)
            m_tool = tool
        End Sub
        Public ReadOnly Property [Tool] As ToolBase
            Get
                Return m_tool
            End Get
        End Property
    End Class
End Namespace
