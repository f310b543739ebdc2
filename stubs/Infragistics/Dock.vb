' Stand-in for Infragistics.Win.UltraWinDock (UltraDockManager and its panes), which is not available here.
' Each docked control pane is shown in a DockableWindow (a caption with the pane's text and a close button
' above the pane's control) inside a WindowDockingArea docked to the form, with a splitter on its inner edge.
' Panes close and show again; the layout (closed panes, area sizes) is saved and loaded as this library's XML.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Namespace Global.Infragistics.Win.UltraWinDock
    Public Class UltraDockManager
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize
        Private ReadOnly m_dockAreas As DockAreasCollection
        Private ReadOnly m_controlPanes As ControlPanesCollection
        Private m_initializing As Boolean
        Public Sub New()
            m_dockAreas = New DockAreasCollection(Me)
            m_controlPanes = New ControlPanesCollection(Me)
        End Sub
        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        ' The control panes of all dock areas, in designer order.
        Public ReadOnly Property [ControlPanes] As ControlPanesCollection
            Get
                Return m_controlPanes
            End Get
        End Property
        Public ReadOnly Property [DockAreas] As DockAreasCollection
            Get
                Return m_dockAreas
            End Get
        End Property
        Public Property [HostControl] As System.Windows.Forms.Control
        ''' <summary>
        ''' In this stub UseDefaultContextMenus is only stored and has no effect, unlike
        ''' Infragistics, where it turns on the right-click menus of pane captions and tabs.
        ''' </summary>
        Public Property [UseDefaultContextMenus] As Boolean

        ' Reads a layout written by SaveAsXML and disposes the stream. Any other content throws.
        Public Sub [LoadFromXML](ByVal stream As System.IO.Stream)
            Dim doc As New System.Xml.XmlDocument()
            Try
                doc.Load(stream)
            Finally
                stream.Dispose()
            End Try
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> "DockLayout" Then
                Throw New FormatException("The dock layout is not in the format this dock manager saves.")
            End If
            For Each node As System.Xml.XmlNode In doc.DocumentElement.SelectNodes("Area")
                Dim el As System.Xml.XmlElement = DirectCast(node, System.Xml.XmlElement)
                Dim area As DockAreaPane = m_dockAreas.Find(New Guid(el.GetAttribute("Id")))
                Dim w, h As Integer
                If area Is Nothing OrElse area.m_window Is Nothing Then Continue For
                If Integer.TryParse(el.GetAttribute("Width"), w) AndAlso Integer.TryParse(el.GetAttribute("Height"), h) Then
                    area.m_window.RestoreSize(w, h)
                End If
            Next
            For Each node As System.Xml.XmlNode In doc.DocumentElement.SelectNodes("Pane")
                Dim el As System.Xml.XmlElement = DirectCast(node, System.Xml.XmlElement)
                Dim pane As DockableControlPane = m_controlPanes.Find(New Guid(el.GetAttribute("Id")))
                If pane Is Nothing Then Continue For
                If el.GetAttribute("Closed") = "True" Then pane.Close() Else pane.Show()
            Next
        End Sub
        Public Sub [SaveAsXML](ByVal stream As System.IO.Stream)
            Dim settings As New System.Xml.XmlWriterSettings()
            settings.Indent = True
            settings.CloseOutput = False
            Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(stream, settings)
                w.WriteStartElement("DockLayout")
                For Each area As DockAreaPane In m_dockAreas
                    If area.m_window Is Nothing Then Continue For
                    w.WriteStartElement("Area")
                    w.WriteAttributeString("Id", area.Id.ToString())
                    w.WriteAttributeString("Width", area.m_window.Width.ToString())
                    w.WriteAttributeString("Height", area.m_window.Height.ToString())
                    w.WriteEndElement()
                Next
                For Each pane As DockableControlPane In m_controlPanes
                    w.WriteStartElement("Pane")
                    w.WriteAttributeString("Id", pane.Id.ToString())
                    w.WriteAttributeString("Text", pane.Text)
                    w.WriteAttributeString("Closed", pane.Closed.ToString())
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
            Attach()
        End Sub

        ' Finds the window and docking area that the designer made for each pane, or makes them in the host.
        Friend Sub Attach()
            If m_initializing Then Return
            For Each area As DockAreaPane In m_dockAreas
                For Each p As DockablePaneBase In area.Panes
                    Dim cp As DockableControlPane = TryCast(p, DockableControlPane)
                    If cp Is Nothing OrElse cp.Control Is Nothing Then Continue For
                    Dim win As DockableWindow = TryCast(cp.Control.Parent, DockableWindow)
                    If win Is Nothing AndAlso HostControl IsNot Nothing Then
                        If area.m_window Is Nothing Then
                            area.m_window = New WindowDockingArea()
                            area.m_window.Owner = Me
                            area.m_window.Dock = DockFor(area.Location)
                            area.m_window.Size = New Size(area.Size.Width + WindowDockingArea.SplitterSize, area.Size.Height + WindowDockingArea.SplitterSize)
                            HostControl.Controls.Add(area.m_window)
                            area.m_window.BringToFront()
                        End If
                        win = New DockableWindow()
                        win.Owner = Me
                        win.Controls.Add(cp.Control)
                        area.m_window.Controls.Add(win)
                    End If
                    If win Is Nothing Then Continue For
                    win.Pane = cp
                    cp.m_window = win
                    Dim dockingArea As WindowDockingArea = TryCast(win.Parent, WindowDockingArea)
                    If dockingArea IsNot Nothing Then
                        area.m_window = dockingArea
                        dockingArea.AreaPane = area
                    End If
                    win.PerformLayout()
                    win.Invalidate()
                Next
                If area.m_window IsNot Nothing Then area.m_window.PerformLayout()
            Next
        End Sub

        Private Shared Function DockFor(ByVal location As DockedLocation) As DockStyle
            Select Case location
                Case DockedLocation.DockedRight : Return DockStyle.Right
                Case DockedLocation.DockedTop : Return DockStyle.Top
                Case DockedLocation.DockedBottom : Return DockStyle.Bottom
                ' A Floating area is docked to the left edge here, unlike Infragistics, which
                ' shows a floating pane in a window of its own.
                Case Else : Return DockStyle.Left
            End Select
        End Function
    End Class

    Public Class ControlPanesCollection
        Implements IEnumerable
        Private ReadOnly m_owner As UltraDockManager
        Friend Sub New(ByVal owner As UltraDockManager)
            m_owner = owner
        End Sub
        Private Function All() As List(Of DockableControlPane)
            Dim list As New List(Of DockableControlPane)
            For Each area As DockAreaPane In m_owner.DockAreas
                For Each p As DockablePaneBase In area.Panes
                    Dim cp As DockableControlPane = TryCast(p, DockableControlPane)
                    If cp IsNot Nothing Then list.Add(cp)
                Next
            Next
            Return list
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return All().Count
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As DockableControlPane
            Get
                Return All()(index)
            End Get
        End Property
        Friend Function Find(ByVal id As Guid) As DockableControlPane
            For Each cp As DockableControlPane In All()
                If cp.Id = id Then Return cp
            Next
            Return Nothing
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function
    End Class
    Public Class DockAreasCollection
        Implements IEnumerable
        Private ReadOnly m_owner As UltraDockManager
        Private ReadOnly m_list As New List(Of DockAreaPane)
        Friend Sub New(ByVal owner As UltraDockManager)
            m_owner = owner
        End Sub
        Public Sub [AddRange](ByVal panes As DockAreaPane())
            m_list.AddRange(panes)
            m_owner.Attach()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property
        Default Public ReadOnly Property [Item](ByVal index As Integer) As DockAreaPane
            Get
                Return m_list(index)
            End Get
        End Property
        Friend Function Find(ByVal id As Guid) As DockAreaPane
            For Each a As DockAreaPane In m_list
                If a.Id = id Then Return a
            Next
            Return Nothing
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class
    Public Class DockablePanesCollection
        Implements IEnumerable
        Private ReadOnly m_owner As DockAreaPane
        Private ReadOnly m_list As New List(Of DockablePaneBase)
        Friend Sub New(ByVal owner As DockAreaPane)
            m_owner = owner
        End Sub
        Public Sub [AddRange](ByVal panes As DockablePaneBase())
            For Each p As DockablePaneBase In panes
                p.m_area = m_owner
                m_list.Add(p)
            Next
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class
    ' Empty edge strips where unpinned panes would show their tabs (no pane here is unpinned).
    Public Class UnpinnedTabArea
        Inherits System.Windows.Forms.Control
        Public Property [Owner] As UltraDockManager
    End Class
    ' The fly-out window of unpinned panes; none are unpinned, so it stays hidden.
    Public Class AutoHideControl
        Inherits System.Windows.Forms.Control
        Public Sub New()
            Visible = False
        End Sub
        Public Property [Owner] As UltraDockManager
    End Class

    ' A docked area holding the windows of one dock area pane, split evenly, with a splitter on its inner edge.
    Public Class WindowDockingArea
        Inherits System.Windows.Forms.Control
        Friend Const SplitterSize As Integer = 5
        Friend AreaPane As DockAreaPane
        Private m_dragStart As Point
        Private m_dragSize As Size
        Private m_dragging As Boolean
        Public Property [Owner] As UltraDockManager

        Private ReadOnly Property Vertical As Boolean
            Get
                Return Dock = DockStyle.Left OrElse Dock = DockStyle.Right OrElse Dock = DockStyle.None OrElse Dock = DockStyle.Fill
            End Get
        End Property
        Private Function SplitterBounds() As Rectangle
            Select Case Dock
                Case DockStyle.Right : Return New Rectangle(0, 0, SplitterSize, Height)
                Case DockStyle.Top : Return New Rectangle(0, Height - SplitterSize, Width, SplitterSize)
                Case DockStyle.Bottom : Return New Rectangle(0, 0, Width, SplitterSize)
                Case Else : Return New Rectangle(Width - SplitterSize, 0, SplitterSize, Height)
            End Select
        End Function
        Private Function OpenWindows() As List(Of DockableWindow)
            Dim list As New List(Of DockableWindow)
            For Each c As Control In Controls
                Dim w As DockableWindow = TryCast(c, DockableWindow)
                If w IsNot Nothing AndAlso (w.Pane Is Nothing OrElse Not w.Pane.Closed) Then list.Add(w)
            Next
            list.Reverse()
            Return list
        End Function
        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim inner As Rectangle = ClientRectangle
            Select Case Dock
                Case DockStyle.Right : inner = New Rectangle(SplitterSize, 0, Width - SplitterSize, Height)
                Case DockStyle.Top : inner = New Rectangle(0, 0, Width, Height - SplitterSize)
                Case DockStyle.Bottom : inner = New Rectangle(0, SplitterSize, Width, Height - SplitterSize)
                Case Else : inner = New Rectangle(0, 0, Width - SplitterSize, Height)
            End Select
            Dim wins As List(Of DockableWindow) = OpenWindows()
            For i As Integer = 0 To wins.Count - 1
                If Vertical Then
                    Dim h As Integer = inner.Height \ wins.Count
                    wins(i).SetBounds(inner.X, inner.Y + i * h, inner.Width, If(i = wins.Count - 1, inner.Height - i * h, h))
                Else
                    Dim w As Integer = inner.Width \ wins.Count
                    wins(i).SetBounds(inner.X + i * w, inner.Y, If(i = wins.Count - 1, inner.Width - i * w, w), inner.Height)
                End If
            Next
        End Sub
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            PerformLayout()
        End Sub
        ' Shows the area while one of its panes is open.
        Friend Sub UpdateShown()
            Visible = OpenWindows().Count > 0
            PerformLayout()
        End Sub
        Friend Sub RestoreSize(ByVal w As Integer, ByVal h As Integer)
            If Vertical Then
                If w >= 20 AndAlso w <= 4000 Then Width = w
            ElseIf h >= 20 AndAlso h <= 4000 Then
                Height = h
            End If
        End Sub
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left AndAlso SplitterBounds().Contains(e.Location) Then
                m_dragging = True
                m_dragStart = Control.MousePosition
                m_dragSize = Size
                Capture = True
            End If
        End Sub
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If m_dragging Then
                DragTo(Control.MousePosition)
            ElseIf SplitterBounds().Contains(e.Location) Then
                Cursor = If(Vertical, Cursors.VSplit, Cursors.HSplit)
            Else
                Cursor = Cursors.Default
            End If
        End Sub
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If m_dragging Then DragTo(Control.MousePosition)
            m_dragging = False
            Capture = False
        End Sub
        ' Resizes the area by how far the splitter was dragged (screen point p).
        Private Sub DragTo(ByVal p As Point)
            Select Case Dock
                Case DockStyle.Right : Width = Math.Max(20, m_dragSize.Width - (p.X - m_dragStart.X))
                Case DockStyle.Top : Height = Math.Max(20, m_dragSize.Height + (p.Y - m_dragStart.Y))
                Case DockStyle.Bottom : Height = Math.Max(20, m_dragSize.Height - (p.Y - m_dragStart.Y))
                Case Else : Width = Math.Max(20, m_dragSize.Width + (p.X - m_dragStart.X))
            End Select
        End Sub
    End Class

    ' One pane's window: an 18-pixel caption with the pane text and a close button, the pane's control below.
    Public Class DockableWindow
        Inherits System.Windows.Forms.Control
        Private Const CaptionHeight As Integer = 18
        Private m_pane As DockableControlPane
        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub
        Public Property [Owner] As UltraDockManager
        Friend Property Pane As DockableControlPane
            Get
                Return m_pane
            End Get
            Set(ByVal value As DockableControlPane)
                m_pane = value
                Invalidate()
            End Set
        End Property
        Private Function CloseButtonBounds() As Rectangle
            ' The caption has only a close button in this stub, unlike Infragistics, whose pane
            ' captions also carry a pin button for unpinning the pane to an edge tab.
            Return New Rectangle(Width - CaptionHeight, 1, CaptionHeight - 2, CaptionHeight - 2)
        End Function
        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            For Each c As Control In Controls
                c.SetBounds(0, CaptionHeight, Width, Math.Max(0, Height - CaptionHeight))
            Next
        End Sub
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            PerformLayout()
        End Sub
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim caption As New Rectangle(0, 0, Width, CaptionHeight)
            e.Graphics.FillRectangle(SystemBrushes.ControlDark, caption)
            Dim text As String = If(m_pane IsNot Nothing, m_pane.Text, "")
            TextRenderer.DrawText(e.Graphics, text, Font, New Rectangle(4, 0, Width - CaptionHeight - 4, CaptionHeight), SystemColors.ControlLightLight, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            Dim b As Rectangle = CloseButtonBounds()
            b.Inflate(-4, -4)
            Using pen As New Pen(SystemColors.ControlLightLight, 2)
                e.Graphics.DrawLine(pen, b.Left, b.Top, b.Right, b.Bottom)
                e.Graphics.DrawLine(pen, b.Left, b.Bottom, b.Right, b.Top)
            End Using
        End Sub
        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button = MouseButtons.Left AndAlso m_pane IsNot Nothing AndAlso CloseButtonBounds().Contains(e.Location) Then m_pane.Close()
        End Sub
    End Class

    Public MustInherit Class DockablePaneBase
        Friend m_area As DockAreaPane
        Private ReadOnly m_id As Guid
        Private m_text As String
        Protected m_closed As Boolean
        Protected Sub New(ByVal id As Guid)
            m_id = id
        End Sub
        Friend ReadOnly Property Id As Guid
            Get
                Return m_id
            End Get
        End Property
        Public Property [Closed] As Boolean
            Get
                Return m_closed
            End Get
            Set(ByVal value As Boolean)
                If value Then Close() Else Show()
            End Set
        End Property
        Public Property [Size] As System.Drawing.Size
        Public Property [Text] As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = value
                OnTextChanged()
            End Set
        End Property
        Protected Overridable Sub OnTextChanged()
        End Sub
        Public Overridable Sub [Show]()
            m_closed = False
        End Sub
        Public Overridable Sub [Close]()
            m_closed = True
        End Sub
    End Class
    Public Class DockableControlPane
        Inherits DockablePaneBase
        Friend m_window As DockableWindow
        ''' <summary>
        ''' parentId, parentIndex, dockedParentId and dockedIndex are ignored in this stub, so a
        ''' pane's place comes only from the DockAreaPane whose Panes it was added to, unlike
        ''' Infragistics, which uses them to rebuild the pane's position in the layout.
        ''' </summary>
        Public Sub New(ByVal id As System.Guid, ByVal parentId As System.Guid, ByVal parentIndex As Integer, ByVal dockedParentId As System.Guid, ByVal dockedIndex As Integer)
            MyBase.New(id)
        End Sub
        Public Property [Control] As System.Windows.Forms.Control
        ''' <summary>
        ''' FlyoutSize and OriginalControlBounds are only stored here; this stub never unpins a pane
        ''' or restores its control's bounds, unlike Infragistics, which uses them for the fly-out
        ''' and for returning the control when the pane is removed.
        ''' </summary>
        Public Property [FlyoutSize] As System.Drawing.Size
        Public Property [OriginalControlBounds] As System.Drawing.Rectangle
        Protected Overrides Sub OnTextChanged()
            If m_window IsNot Nothing Then m_window.Invalidate()
        End Sub
        ' Showing or closing hides the pane's window, and its docking area when no pane there is open.
        Public Overrides Sub [Show]()
            MyBase.Show()
            UpdateWindow()
        End Sub
        Public Overrides Sub [Close]()
            MyBase.Close()
            UpdateWindow()
        End Sub
        Private Sub UpdateWindow()
            If m_window Is Nothing Then Return
            m_window.Visible = Not m_closed
            Dim area As WindowDockingArea = TryCast(m_window.Parent, WindowDockingArea)
            If area IsNot Nothing Then area.UpdateShown()
        End Sub
    End Class
    Public Class DockAreaPane
        Inherits DockablePaneBase
        Friend m_window As WindowDockingArea
        Private ReadOnly m_location As DockedLocation
        Private ReadOnly m_panes As DockablePanesCollection
        Public Sub New(ByVal location As DockedLocation, ByVal id As System.Guid)
            MyBase.New(id)
            m_location = location
            m_panes = New DockablePanesCollection(Me)
        End Sub
        Friend ReadOnly Property Location As DockedLocation
            Get
                Return m_location
            End Get
        End Property
        ''' <summary>
        ''' ChildPaneStyle is only stored in this stub, and WindowDockingArea always splits its
        ''' windows evenly, unlike Infragistics, where TabGroup or SlidingGroup show the area's
        ''' panes as tabs or a sliding group.
        ''' </summary>
        Public Property [ChildPaneStyle] As ChildPaneStyle
        ''' <summary>
        ''' DockedBefore is ignored here, so areas on the same edge stack in the order they are
        ''' added to the host, unlike Infragistics, which orders docked areas by it.
        ''' </summary>
        Public Property [DockedBefore] As System.Guid
        Public ReadOnly Property [Panes] As DockablePanesCollection
            Get
                Return m_panes
            End Get
        End Property
    End Class
    Public Enum DockedLocation
        [Floating]
        [DockedLeft]
        [DockedRight]
        [DockedTop]
        [DockedBottom]
    End Enum
    Public Enum ChildPaneStyle
        [Default]
        [HorizontalSplit]
        [VerticalSplit]
        [TabGroup]
        [SlidingGroup]
    End Enum
End Namespace
