' Stand-in for Infragistics.Win.UltraWinTabControl (UltraTabControl) and Infragistics.Win.UltraWinExplorerBar
' (UltraExplorerBar), which are not available here. The tab control shows its tabs in a TabControl strip and
' lays out the tab pages (the designer parks them at -10000,-10000) below it, showing only the selected one;
' the explorer bar is a scrolling list of groups of clickable items that raises ItemClick.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Namespace Global.Infragistics.Win.UltraWinTabs
    ''' <summary>
    ''' Imitates a tab control and an explorer bar on top of WinForms. The tab control keeps its own
    ''' list of tabs and rebuilds a TabControl strip from it. It shows only the selected tab's page
    ''' below the strip. A selection made in code or by clicking raises a cancellable changing event
    ''' and then a changed event, while a syncing flag stops the strip's own events from
    ''' re-entering. The explorer bar lays out its groups and items as rectangles, paints them
    ''' itself and raises ItemClick when the left button is pressed and released on the same item.
    ''' </summary>
    Public Enum TabOrientation
        [Default]
        [TopLeft]
        [TopRight]
    End Enum
    Public Enum TabLayoutStyle
        [Default]
        [MultiRowSizeToFit] = 6
    End Enum
End Namespace
Namespace Global.Infragistics.Win.UltraWinTabControl
    Public Class UltraTabControl
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize
        Private Const PageMargin As Integer = 2
        Private ReadOnly m_strip As New TabControl()
        Private ReadOnly m_tabs As UltraTabsCollection
        Private m_selected As UltraTab
        Private m_initializing As Boolean
        Private m_syncing As Boolean
        Private m_orientation As Infragistics.Win.UltraWinTabs.TabOrientation
        Private m_layoutStyle As Infragistics.Win.UltraWinTabs.TabLayoutStyle
        Private m_sharedPage As UltraTabSharedControlsPage

        Public Sub New()
            m_tabs = New UltraTabsCollection(Me)
            m_strip.ShowToolTips = True
            m_strip.TabStop = True
            AddHandler m_strip.Selecting, AddressOf OnStripSelecting
            AddHandler m_strip.SelectedIndexChanged, AddressOf OnStripSelectedIndexChanged
            AddHandler m_strip.Click, Sub(s, e) OnClick(e)
            AddHandler m_strip.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler m_strip.HandleCreated, Sub(s, e) BeginInvoke(New MethodInvoker(AddressOf PerformLayout))
            Controls.Add(m_strip)
        End Sub
        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
            m_initializing = True
        End Sub
        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
            m_initializing = False
            TabsChanged()
        End Sub
        Public Event SelectedTabChanged As EventHandler(Of SelectedTabChangedEventArgs)
        Public Event SelectedTabChanging As EventHandler(Of SelectedTabChangingEventArgs)
        Public Property [ActiveTab] As UltraTab
            Get
                Return m_selected
            End Get
            Set(ByVal value As UltraTab)
                SelectTab(value)
            End Set
        End Property
        ''' <summary>
        ''' MinTabWidth is stored but nothing in this stub reads it, so tabs are sized by the
        ''' TabControl strip alone, whereas Infragistics keeps each tab at least this wide.
        ''' </summary>
        Public Property [MinTabWidth] As Integer
        Public Property [SelectedTab] As UltraTab
            Get
                Return m_selected
            End Get
            Set(ByVal value As UltraTab)
                SelectTab(value)
            End Set
        End Property
        Public Property [SharedControlsPage] As UltraTabSharedControlsPage
            Get
                Return m_sharedPage
            End Get
            Set(ByVal value As UltraTabSharedControlsPage)
                m_sharedPage = value
                UpdatePages()
            End Set
        End Property
        ''' <summary>
        ''' ShowTabListButton is stored and ignored here: no button listing the tabs is ever shown,
        ''' unlike Infragistics, which can show one.
        ''' </summary>
        Public Property [ShowTabListButton] As Infragistics.Win.DefaultableBoolean
        Public Property [TabLayoutStyle] As Infragistics.Win.UltraWinTabs.TabLayoutStyle
            Get
                Return m_layoutStyle
            End Get
            Set(ByVal value As Infragistics.Win.UltraWinTabs.TabLayoutStyle)
                m_layoutStyle = value
                m_strip.Multiline = (value = Infragistics.Win.UltraWinTabs.TabLayoutStyle.MultiRowSizeToFit)
                                PerformLayout()
            End Set
        End Property
        ' TopRight starts the tab row at the right edge, so the first tab is the rightmost.
        Public Property [TabOrientation] As Infragistics.Win.UltraWinTabs.TabOrientation
            Get
                Return m_orientation
            End Get
            Set(ByVal value As Infragistics.Win.UltraWinTabs.TabOrientation)
                m_orientation = value
                TabsChanged()
            End Set
        End Property
        Public ReadOnly Property [Tabs] As UltraTabsCollection
            Get
                Return m_tabs
            End Get
        End Property
        ''' <summary>
        ''' UseOsThemes is stored and never read; the look comes entirely from the WinForms
        ''' TabControl strip, whereas Infragistics switches between themed and its own drawing.
        ''' </summary>
        Public Property [UseOsThemes] As Infragistics.Win.DefaultableBoolean

        ' Tabs in the order the strip shows them.
        Private Function DisplayOrder() As List(Of UltraTab)
            Dim list As New List(Of UltraTab)(m_tabs.ToList())
            If m_orientation = Infragistics.Win.UltraWinTabs.TabOrientation.TopRight Then list.Reverse()
            Return list
        End Function

        ' Rebuilds the strip after tabs were added or changed; the first tab is selected if none is.
        Friend Sub TabsChanged()
            If m_initializing Then Return
            If m_selected IsNot Nothing AndAlso m_tabs.IndexOf(m_selected) < 0 Then m_selected = Nothing
            If m_selected Is Nothing AndAlso m_tabs.Count > 0 Then m_selected = m_tabs(0)
            m_syncing = True
            Try
                m_strip.TabPages.Clear()
                For Each t As UltraTab In DisplayOrder()
                    Dim tp As New TabPage(If(t.Text, ""))
                    tp.ToolTipText = If(t.ToolTipText, "")
                    tp.Tag = t
                    m_strip.TabPages.Add(tp)
                Next
                SyncStrip()
            Finally
                m_syncing = False
            End Try
            UpdatePages()
        End Sub

        Friend Sub TabTextChanged(ByVal tab As UltraTab)
            For Each tp As TabPage In m_strip.TabPages
                If tp.Tag Is tab Then
                    tp.Text = If(tab.Text, "")
                    tp.ToolTipText = If(tab.ToolTipText, "")
                End If
            Next
            PerformLayout()
        End Sub

        Private Sub SyncStrip()
            Dim order As List(Of UltraTab) = DisplayOrder()
            Dim i As Integer = order.IndexOf(m_selected)
            If i >= 0 AndAlso m_strip.SelectedIndex <> i Then m_strip.SelectedIndex = i
        End Sub

        ' Selecting in code: SelectedTabChanging may cancel, then the page switches and SelectedTabChanged follows.
        Friend Sub SelectTab(ByVal tab As UltraTab)
            If tab Is Nothing OrElse tab Is m_selected Then Return
            If m_tabs.IndexOf(tab) < 0 Then Throw New ArgumentException("The tab does not belong to this tab control.")
            Dim args As New SelectedTabChangingEventArgs(tab)
            RaiseEvent SelectedTabChanging(Me, args)
            If args.Cancel Then Return
            SetSelected(tab)
        End Sub

        Private Sub SetSelected(ByVal tab As UltraTab)
            m_selected = tab
            m_syncing = True
            Try
                SyncStrip()
            Finally
                m_syncing = False
            End Try
            UpdatePages()
            RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs())
        End Sub

        Private Sub OnStripSelecting(ByVal sender As Object, ByVal e As TabControlCancelEventArgs)
            If m_syncing OrElse e.TabPage Is Nothing Then Return
            Dim tab As UltraTab = TryCast(e.TabPage.Tag, UltraTab)
            If tab Is Nothing OrElse tab Is m_selected Then Return
            Dim args As New SelectedTabChangingEventArgs(tab)
            RaiseEvent SelectedTabChanging(Me, args)
            If args.Cancel Then e.Cancel = True
        End Sub

        Private Sub OnStripSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_syncing Then Return
            Dim tp As TabPage = m_strip.SelectedTab
            If tp Is Nothing Then Return
            Dim tab As UltraTab = TryCast(tp.Tag, UltraTab)
            If tab IsNot Nothing AndAlso tab IsNot m_selected Then SetSelected(tab)
        End Sub

        ' Only the selected tab's page shows; the shared page sits behind its controls.
        Private Sub UpdatePages()
            If m_initializing Then Return
            For Each t As UltraTab In m_tabs
                If t.TabPage IsNot Nothing AndAlso t IsNot m_selected Then t.TabPage.Visible = False
            Next
            If m_selected IsNot Nothing AndAlso m_selected.TabPage IsNot Nothing Then
                Dim page As UltraTabPageControl = m_selected.TabPage
                If page.Parent IsNot Me Then Controls.Add(page)
                If m_sharedPage IsNot Nothing Then
                    page.Controls.Add(m_sharedPage)
                    m_sharedPage.Dock = DockStyle.Fill
                    m_sharedPage.SendToBack()
                End If
                page.Visible = True
            ElseIf m_sharedPage IsNot Nothing Then
                m_sharedPage.Visible = False
            End If
            PerformLayout()
        End Sub

        Private Function StripHeight() As Integer
            If m_strip.TabCount = 0 Then Return 0
            Dim bottom As Integer = 0
            For i As Integer = 0 To m_strip.TabCount - 1
                bottom = Math.Max(bottom, m_strip.GetTabRect(i).Bottom)
            Next
            ' Before its window exists the strip has measured no tab yet: assume one row.
            If bottom <= 0 Then bottom = Math.Max(m_strip.ItemSize.Height, Font.Height + 7)
            Return bottom + 2
        End Function

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            m_strip.SetBounds(0, 0, Width, Height)
            Dim top As Integer = StripHeight()
            m_strip.Height = top + PageMargin
            For Each c As Control In Controls
                If TypeOf c Is UltraTabPageControl OrElse TypeOf c Is UltraTabSharedControlsPage Then
                    c.SetBounds(PageMargin, top, Math.Max(0, Width - 2 * PageMargin), Math.Max(0, Height - top - PageMargin))
                End If
            Next
        End Sub
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            PerformLayout()
        End Sub
        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is UltraTabPageControl OrElse TypeOf e.Control Is UltraTabSharedControlsPage Then
                If m_initializing OrElse m_tabs.Count = 0 Then e.Control.Visible = False
                m_strip.SendToBack()
            End If
        End Sub
    End Class
    Public Class UltraTabsCollection
        Implements IEnumerable
        Private ReadOnly m_owner As UltraTabControl
        Private ReadOnly m_list As New List(Of UltraTab)
        Friend Sub New(ByVal owner As UltraTabControl)
            m_owner = owner
        End Sub
        Public ReadOnly Property [Count] As Integer
            Get
                Return m_list.Count
            End Get
        End Property
        Public Sub [AddRange](ByVal tabs As UltraTab())
            For Each t As UltraTab In tabs
                t.m_owner = m_owner
                m_list.Add(t)
            Next
            m_owner.TabsChanged()
        End Sub
        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraTab
            Get
                Return m_list(index)
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal key As String) As UltraTab
            Get
                For Each t As UltraTab In m_list
                    If String.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase) Then Return t
                Next
                Throw New ArgumentException("No tab has the key '" & key & "'.", NameOf(key))
            End Get
        End Property
        Friend Function IndexOf(ByVal tab As UltraTab) As Integer
            Return m_list.IndexOf(tab)
        End Function
        Friend Function ToList() As List(Of UltraTab)
            Return New List(Of UltraTab)(m_list)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.ToArray().GetEnumerator()
        End Function
    End Class
    Public Class UltraTabPageControl
        Inherits System.Windows.Forms.Panel
    End Class
    Public Class UltraTabSharedControlsPage
        Inherits System.Windows.Forms.Panel
    End Class
    Public Class UltraTab
        Inherits Infragistics.Shared.KeyedSubObjectBase
        Friend m_owner As UltraTabControl
        Private m_text As String
        Private m_toolTipText As String
        Public Sub New()
        End Sub
        Public ReadOnly Property [Index] As Integer
            Get
                If m_owner Is Nothing Then Return -1
                Return m_owner.Tabs.IndexOf(Me)
            End Get
        End Property
        Public Property [Selected] As Boolean
            Get
                Return m_owner IsNot Nothing AndAlso m_owner.SelectedTab Is Me
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso m_owner IsNot Nothing Then m_owner.SelectTab(Me)
            End Set
        End Property
        Public Property [TabPage] As UltraTabPageControl
        Public Property [Text] As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = value
                If m_owner IsNot Nothing Then m_owner.TabTextChanged(Me)
            End Set
        End Property
        Public Property [ToolTipText] As String
            Get
                Return m_toolTipText
            End Get
            Set(ByVal value As String)
                m_toolTipText = value
                If m_owner IsNot Nothing Then m_owner.TabTextChanged(Me)
            End Set
        End Property
    End Class
    ''' <summary>
    ''' This stub's args carry no data, whereas the Infragistics class exposes Tab and
    ''' PreviousSelectedTab. Handlers here must read SelectedTab from the control instead.
    ''' </summary>
    Public Class SelectedTabChangedEventArgs
        Inherits System.EventArgs
    End Class
    Public Class SelectedTabChangingEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Private ReadOnly m_tab As UltraTab
        Public Sub New(ByVal tab As UltraTab)
            m_tab = tab
        End Sub
        Public ReadOnly Property [Tab] As UltraTab
            Get
                Return m_tab
            End Get
        End Property
    End Class
End Namespace
Namespace Global.Infragistics.Win.UltraWinExplorerBar
    ' A scrolling list of groups of items; Listbar style shows each item's large image above its text.
    Public Class UltraExplorerBar
        Inherits System.Windows.Forms.ScrollableControl
        Implements System.ComponentModel.ISupportInitialize
        Private Const HeaderHeight As Integer = 22
        Private ReadOnly m_groups As UltraExplorerBarGroupsCollection
        Private ReadOnly m_rects As New List(Of KeyValuePair(Of Rectangle, UltraExplorerBarItem))
        Private ReadOnly m_headers As New List(Of KeyValuePair(Of Rectangle, UltraExplorerBarGroup))
        Private m_hot As UltraExplorerBarItem
        Private m_pressed As UltraExplorerBarItem
        Public Sub New()
            m_groups = New UltraExplorerBarGroupsCollection(Me)
            AutoScroll = True
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            BackColor = SystemColors.Window
        End Sub
        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
            ItemsChanged()
        End Sub
        Public Event ItemClick As EventHandler(Of ItemEventArgs)
        Public ReadOnly Property [Groups] As UltraExplorerBarGroupsCollection
            Get
                Return m_groups
            End Get
        End Property
        ''' <summary>
        ''' Of the properties from here through ViewStyle, only Style changes layout and painting in
        ''' this stub. NavigationAllowGroupReorder, NavigationCurrentGroupAreaHeaderVisible,
        ''' ScrollBarLook, ShowDefaultContextMenu and ViewStyle are stored and ignored, while
        ''' Infragistics applies them.
        ''' </summary>
        Public Property [NavigationAllowGroupReorder] As Boolean
        Public Property [NavigationCurrentGroupAreaHeaderVisible] As Boolean
        Public Property [ScrollBarLook] As Infragistics.Win.UltraWinScrollBar.ScrollBarLook
        Public Property [ShowDefaultContextMenu] As Boolean
        Public Property [Style] As UltraExplorerBarStyle
        Public Property [ViewStyle] As UltraExplorerBarViewStyle

        Private Shared Function ItemImage(ByVal item As UltraExplorerBarItem) As Image
            Dim app As Infragistics.Win.Appearance = item.Settings.AppearancesLarge.Appearance
            If app Is Nothing Then Return Nothing
            Return TryCast(app.Image, Image)
        End Function

        ' Breaks an item text into lines that fit the width, at spaces.
        Private Function WrapLines(ByVal text As String, ByVal width As Integer) As List(Of String)
            Dim lines As New List(Of String)
            Dim line As String = ""
            For Each word As String In text.Split(" "c)
                Dim candidate As String = If(line.Length = 0, word, line & " " & word)
                If line.Length > 0 AndAlso TextRenderer.MeasureText(candidate, Font).Width > width Then
                    lines.Add(line)
                    line = word
                Else
                    line = candidate
                End If
            Next
            lines.Add(line)
            Return lines
        End Function

        ' Works out where each group header and item goes (unscrolled coordinates).
        Friend Sub ItemsChanged()
            ' Measured for the full width; if the items overflow, again for the width beside the scroll bar.
            Dim y As Integer = Measure(Width)
            If y > Height Then y = Measure(Width - SystemInformation.VerticalScrollBarWidth)
            AutoScrollMinSize = New Size(0, y)
            Invalidate()
        End Sub

        Private Function Measure(ByVal w As Integer) As Integer
            m_rects.Clear()
            m_headers.Clear()
            Dim y As Integer = 0
            Dim textH As Integer = Font.Height
            For Each g As UltraExplorerBarGroup In m_groups
                If Not String.IsNullOrEmpty(g.Text) Then
                    m_headers.Add(New KeyValuePair(Of Rectangle, UltraExplorerBarGroup)(New Rectangle(0, y, w, HeaderHeight), g))
                    y += HeaderHeight
                End If
                For Each item As UltraExplorerBarItem In g.Items
                    Dim img As Image = ItemImage(item)
                    Dim h As Integer
                    If Style = UltraExplorerBarStyle.Listbar Then
                        h = If(img IsNot Nothing, img.Height + 4, 0) + textH * WrapLines(If(item.Text, ""), w - 4).Count + 8
                    Else
                        h = Math.Max(If(img IsNot Nothing, img.Height, 0), textH) + 8
                    End If
                    m_rects.Add(New KeyValuePair(Of Rectangle, UltraExplorerBarItem)(New Rectangle(0, y, w, h), item))
                    y += h
                Next
            Next
            Return y
        End Function

        Private Function ItemAt(ByVal p As Point) As UltraExplorerBarItem
            Dim pt As New Point(p.X - AutoScrollPosition.X, p.Y - AutoScrollPosition.Y)
            For Each kv As KeyValuePair(Of Rectangle, UltraExplorerBarItem) In m_rects
                If kv.Key.Contains(pt) Then Return kv.Value
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
            Dim fore As Color = If(Enabled, ForeColor, SystemColors.GrayText)
            For Each kv As KeyValuePair(Of Rectangle, UltraExplorerBarGroup) In m_headers
                g.FillRectangle(SystemBrushes.Control, kv.Key)
                TextRenderer.DrawText(g, kv.Value.Text, Font, kv.Key, SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
            Next
            For Each kv As KeyValuePair(Of Rectangle, UltraExplorerBarItem) In m_rects
                Dim r As Rectangle = kv.Key
                Dim item As UltraExplorerBarItem = kv.Value
                If Enabled AndAlso item Is m_hot Then
                    g.FillRectangle(If(item Is m_pressed, SystemBrushes.ControlDark, SystemBrushes.ControlLight), r)
                End If
                Dim img As Image = ItemImage(item)
                Dim text As String = If(item.Text, "")
                If Style = UltraExplorerBarStyle.Listbar Then
                    Dim ty As Integer = r.Y + 4
                    If img IsNot Nothing Then
                        Dim ir As New Rectangle(r.X + (r.Width - img.Width) \ 2, r.Y + 4, img.Width, img.Height)
                        If Enabled Then g.DrawImage(img, ir) Else ControlPaint.DrawImageDisabled(g, img, ir.X, ir.Y, BackColor)
                        ty = ir.Bottom + 4
                    End If
                    For Each line As String In WrapLines(text, r.Width - 4)
                        TextRenderer.DrawText(g, line, Font, New Rectangle(r.X + 2, ty, r.Width - 4, Font.Height), fore, TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoPrefix)
                        ty += Font.Height
                    Next
                Else
                    Dim tx As Integer = r.X + 4
                    If img IsNot Nothing Then
                        g.DrawImage(img, New Rectangle(tx, r.Y + (r.Height - img.Height) \ 2, img.Width, img.Height))
                        tx += img.Width + 4
                    End If
                    TextRenderer.DrawText(g, text, Font, New Rectangle(tx, r.Y, r.Right - tx, r.Height), fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
                End If
            Next
        End Sub
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            ItemsChanged()
        End Sub
        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            Invalidate()
        End Sub
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim item As UltraExplorerBarItem = ItemAt(e.Location)
            If item IsNot m_hot Then
                m_hot = item
                Cursor = If(item IsNot Nothing, Cursors.Hand, Cursors.Default)
                Invalidate()
            End If
        End Sub
        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            m_hot = Nothing
            m_pressed = Nothing
            Invalidate()
        End Sub
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then
                m_pressed = ItemAt(e.Location)
                Invalidate()
            End If
        End Sub
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim item As UltraExplorerBarItem = ItemAt(e.Location)
            Dim pressed As UltraExplorerBarItem = m_pressed
            m_pressed = Nothing
            Invalidate()
            If item IsNot Nothing AndAlso item Is pressed Then PerformItemClick(item)
        End Sub
        Friend Sub PerformItemClick(ByVal item As UltraExplorerBarItem)
            If Enabled Then RaiseEvent ItemClick(Me, New ItemEventArgs(item))
        End Sub
    End Class
    Public Class UltraExplorerBarGroupsCollection
        Implements IEnumerable
        Private ReadOnly m_owner As UltraExplorerBar
        Private ReadOnly m_list As New List(Of UltraExplorerBarGroup)
        Friend Sub New(ByVal owner As UltraExplorerBar)
            m_owner = owner
        End Sub
        Public Sub [AddRange](ByVal groups As UltraExplorerBarGroup())
            For Each g As UltraExplorerBarGroup In groups
                g.m_owner = m_owner
                m_list.Add(g)
            Next
            m_owner.ItemsChanged()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraExplorerBarGroup
            Get
                Return m_list(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class
    Public Class UltraExplorerBarGroup
        Inherits Infragistics.Shared.KeyedSubObjectBase
        Friend m_owner As UltraExplorerBar
        Private ReadOnly m_items As UltraExplorerBarItemsCollection
        Private m_text As String
        Public Sub New()
            m_items = New UltraExplorerBarItemsCollection(Me)
        End Sub
        Public ReadOnly Property [Items] As UltraExplorerBarItemsCollection
            Get
                Return m_items
            End Get
        End Property
        Public Property [Text] As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = value
                If m_owner IsNot Nothing Then m_owner.ItemsChanged()
            End Set
        End Property
    End Class
    Public Class UltraExplorerBarItemsCollection
        Implements IEnumerable
        Private ReadOnly m_group As UltraExplorerBarGroup
        Private ReadOnly m_list As New List(Of UltraExplorerBarItem)
        Friend Sub New(ByVal group As UltraExplorerBarGroup)
            m_group = group
        End Sub
        Public Sub [AddRange](ByVal items As UltraExplorerBarItem())
            m_list.AddRange(items)
            If m_group.m_owner IsNot Nothing Then m_group.m_owner.ItemsChanged()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraExplorerBarItem
            Get
                Return m_list(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class
    Public Class UltraExplorerBarItem
        Inherits Infragistics.Shared.KeyedSubObjectBase
        Private ReadOnly m_settings As New UltraExplorerBarItemSettings()
        Public Sub New()
        End Sub
        Public ReadOnly Property [Settings] As UltraExplorerBarItemSettings
            Get
                Return m_settings
            End Get
        End Property
        ''' <summary>
        ''' Setting Text on an item already in the bar does not re-measure or repaint it here,
        ''' unlike group Text, which calls ItemsChanged. Infragistics redraws the item when its text
        ''' changes.
        ''' </summary>
        Public Property [Text] As String
    End Class
    Public Class UltraExplorerBarItemSettings
        Private ReadOnly m_large As New AppearancesHolder()
        Public ReadOnly Property [AppearancesLarge] As AppearancesHolder
            Get
                Return m_large
            End Get
        End Property
    End Class
    Public Class AppearancesHolder
        Public Property [Appearance] As Infragistics.Win.Appearance
    End Class
    Public Class ItemEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_item As UltraExplorerBarItem
        Public Sub New(ByVal item As UltraExplorerBarItem)
            m_item = item
        End Sub
        Public ReadOnly Property [Item] As UltraExplorerBarItem
            Get
                Return m_item
            End Get
        End Property
    End Class
    Public Enum UltraExplorerBarViewStyle
        [Default]
        [Office2003]
    End Enum
    Public Enum UltraExplorerBarStyle
        [ExplorerBar]
        [Listbar]
    End Enum
End Namespace
