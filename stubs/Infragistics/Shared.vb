' Stand-in for the Infragistics shared types and simple controls (not available here), built on plain
' Windows Forms: Infragistics.Shared base classes, Infragistics.Win appearance / value lists / enums /
' UI elements, Misc (button, label), UltraWinEditors (text, check, combo, numeric, date, colour,
' picture), progress bar, status bar and the scroll bar look.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Namespace Global.Infragistics.Shared
    Public MustInherit Class SubObjectBase
        ' Stored as given (the program compares some tags by reference).
        Public Property [Tag] As Object
    End Class

    Public MustInherit Class KeyedSubObjectBase
        Inherits SubObjectBase
        Public Property [Key] As String

        Protected Overridable Sub OnAddedToCollection(ByVal primaryCollection As KeyedSubObjectsCollectionBase)
        End Sub

        Protected Overridable Sub OnRemovedFromCollection(ByVal primaryCollection As KeyedSubObjectsCollectionBase)
        End Sub

        Friend Sub NotifyAdded(ByVal collection As KeyedSubObjectsCollectionBase)
            OnAddedToCollection(collection)
        End Sub

        Friend Sub NotifyRemoved(ByVal collection As KeyedSubObjectsCollectionBase)
            OnRemovedFromCollection(collection)
        End Sub
    End Class

    ' Base of keyed collections: holds the items; derived collections call RaiseAdded/RaiseRemoved
    ' so that the items' OnAddedToCollection/OnRemovedFromCollection run.
    Public MustInherit Class KeyedSubObjectsCollectionBase
        Friend ReadOnly List As New List(Of KeyedSubObjectBase)

        Public ReadOnly Property [Count] As Integer
            Get
                SyncLock List
                    Return List.Count
                End SyncLock
            End Get
        End Property

        Friend Sub RaiseAdded(ByVal item As KeyedSubObjectBase)
            item.NotifyAdded(Me)
        End Sub

        Friend Sub RaiseRemoved(ByVal item As KeyedSubObjectBase)
            item.NotifyRemoved(Me)
        End Sub
    End Class
End Namespace

Namespace Global.Infragistics.Win
    ' A bag of look settings; the owner control renders it. Shared by reference between owners, so
    ' it reports changes (Friend event Changed) to the owners that listen.
    Public Class Appearance
        Inherits Infragistics.Shared.KeyedSubObjectBase

        Private m_BackColor As Color
        Private m_BackColor2 As Color
        Private m_ForeColor As Color
        Private m_Image As Object
        Private m_ImageBackground As Image
        Private m_ImageBackgroundStyle As ImageBackgroundStyle
        Private m_TextHAlign As HAlign
        Private m_TextVAlign As VAlign
        Private m_FontData As New FontData()

        Friend Event Changed As EventHandler

        Public Sub New()
            AddHandler m_FontData.Changed, AddressOf OnChanged
        End Sub

        Public Property [BackColor] As Color
            Get
                Return m_BackColor
            End Get
            Set(ByVal value As Color)
                m_BackColor = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [BackColor2] As Color
            Get
                Return m_BackColor2
            End Get
            Set(ByVal value As Color)
                m_BackColor2 = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [ForeColor] As Color
            Get
                Return m_ForeColor
            End Get
            Set(ByVal value As Color)
                m_ForeColor = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' An Image, or an Integer index into the owner's ImageList; returned exactly as assigned.
        Public Property [Image] As Object
            Get
                Return m_Image
            End Get
            Set(ByVal value As Object)
                m_Image = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [ImageBackground] As Image
            Get
                Return m_ImageBackground
            End Get
            Set(ByVal value As Image)
                m_ImageBackground = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [ImageBackgroundStyle] As ImageBackgroundStyle
            Get
                Return m_ImageBackgroundStyle
            End Get
            Set(ByVal value As ImageBackgroundStyle)
                m_ImageBackgroundStyle = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [TextHAlign] As HAlign
            Get
                Return m_TextHAlign
            End Get
            Set(ByVal value As HAlign)
                m_TextHAlign = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [TextVAlign] As VAlign
            Get
                Return m_TextVAlign
            End Get
            Set(ByVal value As VAlign)
                m_TextVAlign = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' The designer's string forms of the alignments ("Left", "Middle", ...).
        Public Property [TextHAlignAsString] As String
            Get
                Return m_TextHAlign.ToString()
            End Get
            Set(ByVal value As String)
                TextHAlign = DirectCast([Enum].Parse(GetType(HAlign), value, True), HAlign)
            End Set
        End Property

        Public Property [TextVAlignAsString] As String
            Get
                Return m_TextVAlign.ToString()
            End Get
            Set(ByVal value As String)
                TextVAlign = DirectCast([Enum].Parse(GetType(VAlign), value, True), VAlign)
            End Set
        End Property

        Public Property [TextTrimming] As TextTrimming
        Public Property [ThemedElementAlpha] As Alpha

        Public ReadOnly Property [FontData] As FontData
            Get
                Return m_FontData
            End Get
        End Property

        ' The alignment as a ContentAlignment; a Default part keeps the fallback's.
        Friend Function Alignment(ByVal fallback As ContentAlignment) As ContentAlignment
            Dim bit = 0
            While (1 << bit) < CInt(fallback)
                bit += 1
            End While
            Dim row = bit \ 4
            Dim col = bit Mod 4
            If m_TextVAlign <> VAlign.Default Then row = CInt(m_TextVAlign) - 1
            If m_TextHAlign <> HAlign.Default Then col = CInt(m_TextHAlign) - 1
            Return CType(1 << (row * 4 + col), ContentAlignment)
        End Function

        Friend Function Clone() As Appearance
            Dim a = DirectCast(MemberwiseClone(), Appearance)
            a.ChangedEvent = Nothing
            a.m_FontData = New FontData()
            a.m_FontData.SizeInPoints = m_FontData.SizeInPoints
            AddHandler a.m_FontData.Changed, AddressOf a.OnChanged
            Return a
        End Function

        Private Sub OnChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class FontData
        Private m_Size As Single
        Friend Event Changed As EventHandler

        ' Font size in points (0 = the owner's font).
        Public Property [SizeInPoints] As Single
            Get
                Return m_Size
            End Get
            Set(ByVal value As Single)
                m_Size = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ' A hit-test element. The owner control supplies how to find the element under a point and the
    ' objects (column, header, ...) an element stands for.
    Public Class UIElement
        Private ReadOnly m_Finder As Func(Of Point, UIElement)
        Private ReadOnly m_Contexts As Object()

        Public Sub New()
            m_Contexts = New Object() {}
        End Sub

        Friend Sub New(ByVal finder As Func(Of Point, UIElement), ByVal ParamArray contexts As Object())
            m_Finder = finder
            m_Contexts = If(contexts, New Object() {})
        End Sub

        Public Overridable Function [ElementFromPoint](ByVal point As System.Drawing.Point) As UIElement
            If m_Finder Is Nothing Then Return Nothing
            Return m_Finder(point)
        End Function

        ' The first context object of the given type, or Nothing.
        Public Overridable Function [GetContext](ByVal type As System.Type) As Object
            For Each c In m_Contexts
                If c IsNot Nothing AndAlso type.IsInstanceOfType(c) Then Return c
            Next
            Return Nothing
        End Function
    End Class

    Public Class ValueList
        Private ReadOnly m_Items As New ValueListItemsCollection()

        Public ReadOnly Property [ValueListItems] As ValueListItemsCollection
            Get
                Return m_Items
            End Get
        End Property
    End Class

    ' Items in insertion order; owners (combo editor, grid) listen to Changed.
    Public Class ValueListItemsCollection
        Private ReadOnly m_List As New List(Of ValueListItem)
        Friend Event Changed As EventHandler

        Friend ReadOnly Property Items As List(Of ValueListItem)
            Get
                Return m_List
            End Get
        End Property

        Public Sub [Clear]()
            m_List.Clear()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property [Count] As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Default Public ReadOnly Property [Item](ByVal index As Integer) As ValueListItem
            Get
                Return m_List(index)
            End Get
        End Property

        Public Function [Add](ByVal dataValue As Object) As ValueListItem
            Return Add(dataValue, If(dataValue Is Nothing, "", dataValue.ToString()))
        End Function

        Public Function [Add](ByVal dataValue As Object, ByVal displayText As String) As ValueListItem
            Dim item As New ValueListItem(dataValue, displayText)
            m_List.Add(item)
            RaiseEvent Changed(Me, EventArgs.Empty)
            Return item
        End Function
    End Class

    Public Class ValueListItem
        Private ReadOnly m_DataValue As Object
        Private ReadOnly m_DisplayText As String

        Friend Sub New(ByVal dataValue As Object, ByVal displayText As String)
            m_DataValue = dataValue
            m_DisplayText = If(displayText, "")
        End Sub

        ' The object given to Add, unchanged.
        Public ReadOnly Property [DataValue] As Object
            Get
                Return m_DataValue
            End Get
        End Property

        Public ReadOnly Property [DisplayText] As String
            Get
                Return m_DisplayText
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_DisplayText
        End Function
    End Class

    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum

    ' Saved as integers in the user settings: the numbers must stay.
    Public Enum HAlign
        [Default] = 0
        [Left] = 1
        [Center] = 2
        [Right] = 3
    End Enum

    Public Enum VAlign
        [Default] = 0
        [Top] = 1
        [Middle] = 2
        [Bottom] = 3
    End Enum

    Public Enum UIElementBorderStyle
        [Default]
        [None]
        [Solid]
        [Inset]
        [InsetSoft]
        [Raised]
        [Dotted]
    End Enum

    Public Enum Alpha
        [Default]
        [Opaque]
        [Transparent]
    End Enum

    Public Enum TextTrimming
        [Default]
        [None]
    End Enum

    Public Enum ImageBackgroundStyle
        [Default]
        [Centered]
        [Stretched]
        [Tiled]
    End Enum

    ' Border drawing shared by the simple controls.
    Friend Module Borders
        Friend Sub Draw(ByVal g As Graphics, ByVal r As Rectangle, ByVal style As UIElementBorderStyle)
            Select Case style
                Case UIElementBorderStyle.None
                Case UIElementBorderStyle.Inset, UIElementBorderStyle.InsetSoft
                    ControlPaint.DrawBorder3D(g, r, Border3DStyle.SunkenOuter)
                Case UIElementBorderStyle.Raised
                    ControlPaint.DrawBorder3D(g, r, Border3DStyle.RaisedInner)
                Case UIElementBorderStyle.Dotted
                    ControlPaint.DrawBorder(g, r, SystemColors.ControlDark, ButtonBorderStyle.Dotted)
                Case Else
                    ControlPaint.DrawBorder(g, r, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End Select
        End Sub
    End Module
End Namespace

Namespace Global.Infragistics.Win.Misc
    ' A Button (IButtonControl: AcceptButton/CancelButton and DialogResult work) that shows its
    ' Appearance image and colours.
    Public Class UltraButton
        Inherits System.Windows.Forms.Button

        Private m_Appearance As Infragistics.Win.Appearance

        Public Property [Appearance] As Infragistics.Win.Appearance
            Get
                Return m_Appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                If m_Appearance IsNot Nothing Then RemoveHandler m_Appearance.Changed, AddressOf ApplyAppearance
                m_Appearance = value
                If m_Appearance IsNot Nothing Then AddHandler m_Appearance.Changed, AddressOf ApplyAppearance
                ApplyAppearance(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property [ShowOutline] As Boolean

        ' Mono's Button leaves the text out when the button is less than about 8 px taller than the
        ' font (the designer's 20 px buttons): draw it here in that case.
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Text.Length = 0 OrElse ClientSize.Height - 8 > Font.Height Then Return
            Dim color = If(Enabled, ForeColor, SystemColors.GrayText)
            Dim flags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
            If Not ShowKeyboardCues Then flags = flags Or TextFormatFlags.HidePrefix
            TextRenderer.DrawText(e.Graphics, Text, Font, Rectangle.Inflate(ClientRectangle, -2, 0), color, flags)
        End Sub

        ''' <summary>
        ''' Only the Appearance's Image (and only an Image object, not an ImageList index),
        ''' BackColor and ForeColor reach the button in this stub. BackColor2, FontData, alignment
        ''' and the image background settings are ignored, unlike Infragistics, which renders them.
        ''' </summary>
        Private Sub ApplyAppearance(ByVal sender As Object, ByVal e As EventArgs)
            If m_Appearance Is Nothing Then Return
            Dim img = TryCast(m_Appearance.Image, Image)
            If img IsNot Nothing Then
                Image = img
                ImageAlign = ContentAlignment.MiddleCenter
            End If
            If Not m_Appearance.BackColor.IsEmpty Then BackColor = m_Appearance.BackColor
            If Not m_Appearance.ForeColor.IsEmpty Then ForeColor = m_Appearance.ForeColor
        End Sub
    End Class

    Public Class UltraLabel
        Inherits System.Windows.Forms.Label

        Private m_Appearance As Infragistics.Win.Appearance

        Public Property [Appearance] As Infragistics.Win.Appearance
            Get
                Return m_Appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                If m_Appearance IsNot Nothing Then RemoveHandler m_Appearance.Changed, AddressOf ApplyAppearance
                m_Appearance = value
                If m_Appearance IsNot Nothing Then AddHandler m_Appearance.Changed, AddressOf ApplyAppearance
                ApplyAppearance(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' This stub applies only alignment, an Image object, BackColor and ForeColor to the label.
        ''' BackColor2, FontData and the image background settings have no effect here, unlike
        ''' Infragistics.
        ''' </summary>
        Private Sub ApplyAppearance(ByVal sender As Object, ByVal e As EventArgs)
            If m_Appearance Is Nothing Then Return
            TextAlign = m_Appearance.Alignment(TextAlign)
            Dim img = TryCast(m_Appearance.Image, Image)
            If img IsNot Nothing Then Image = img
            If Not m_Appearance.BackColor.IsEmpty Then BackColor = m_Appearance.BackColor
            If Not m_Appearance.ForeColor.IsEmpty Then ForeColor = m_Appearance.ForeColor
        End Sub
    End Class
End Namespace

Namespace Global.Infragistics.Win.UltraWinEditors
    ' A TextBox whose Value is its text; ValueChanged follows every text change.
    Public Class UltraTextEditor
        Inherits System.Windows.Forms.TextBox
        Implements System.ComponentModel.ISupportInitialize

        Public Event ValueChanged As EventHandler

        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Property [Value] As Object
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = If(value Is Nothing OrElse TypeOf value Is DBNull, "", Convert.ToString(value))
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class UltraCheckEditor
        Inherits System.Windows.Forms.CheckBox
    End Class

    ' A drop-down (free text allowed) of ValueListItems, kept in insertion order.
    ' ValueChanged comes before SelectionChanged when the user picks an item.
    Public Class UltraComboEditor
        Inherits System.Windows.Forms.ComboBox
        Implements System.ComponentModel.ISupportInitialize

        Public Event ValueChanged As EventHandler
        Public Event SelectionChanged As EventHandler

        Private ReadOnly m_Items As New Infragistics.Win.ValueListItemsCollection()
        Private m_LastValue As String = ""

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDown
            AddHandler m_Items.Changed, AddressOf ItemsChanged
        End Sub

        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Shadows ReadOnly Property [Items] As Infragistics.Win.ValueListItemsCollection
            Get
                Return m_Items
            End Get
        End Property

        Public Shadows Property [SelectedItem] As Infragistics.Win.ValueListItem
            Get
                Return TryCast(MyBase.SelectedItem, Infragistics.Win.ValueListItem)
            End Get
            Set(ByVal value As Infragistics.Win.ValueListItem)
                MyBase.SelectedItem = value
            End Set
        End Property

        ' Removes the items and the text.
        Public Sub [Clear]()
            m_Items.Clear()
            Text = ""
        End Sub

        ' Mirrors the ValueListItemsCollection into the ComboBox list.
        Private Sub ItemsChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim list = m_Items.Items
            If list.Count = MyBase.Items.Count + 1 AndAlso (MyBase.Items.Count = 0 OrElse MyBase.Items(MyBase.Items.Count - 1) Is list(list.Count - 2)) Then
                MyBase.Items.Add(list(list.Count - 1))
            Else
                MyBase.Items.Clear()
                For Each item In list
                    MyBase.Items.Add(item)
                Next
            End If
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If Text <> m_LastValue Then
                m_LastValue = Text
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End If
            If SelectedIndex >= 0 Then RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If Text = m_LastValue Then Return
            m_LastValue = Text
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ' An integer editor: a TextBox with optional spin buttons. The spin buttons only raise
    ' EditorSpinButtonClick (the program steps and clamps the value itself). Focus, key and text
    ' events of the inner TextBox are raised on the editor.
    Public Class UltraNumericEditor
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event ValueChanged As EventHandler
        Public Event EditorSpinButtonClick As EventHandler(Of SpinButtonClickEventArgs)

        Private ReadOnly m_Box As New TextBox()
        Private ReadOnly m_Spin As New SpinButtons()
        Private ReadOnly m_Buttons As New EditorButtonsCollection()
        Private m_MaskInput As String

        Public Sub New()
            m_Box.Dock = DockStyle.Fill
            m_Spin.Dock = DockStyle.Right
            m_Spin.Width = 16
            m_Spin.Visible = False
            SetStyle(ControlStyles.Selectable, False)
            Controls.Add(m_Box)
            Controls.Add(m_Spin)
            AddHandler m_Buttons.Changed, Sub(s, e) m_Spin.Visible = m_Buttons.HasSpin
            AddHandler m_Spin.Spin, AddressOf OnSpin
            AddHandler m_Box.TextChanged, Sub(s, e) OnTextChanged(e)
            AddHandler m_Box.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler m_Box.LostFocus, Sub(s, e)
                                            If Value IsNot Nothing Then m_Box.Text = CStr(Value)
                                            OnLostFocus(e)
                                        End Sub
            AddHandler m_Box.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler m_Box.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler m_Box.KeyPress, AddressOf BoxKeyPress
            Size = New Size(100, 21)
        End Sub

        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property [ButtonsRight] As EditorButtonsCollection
            Get
                Return m_Buttons
            End Get
        End Property

        ' "nn" = at most two digits.
        Public Property [MaskInput] As String
            Get
                Return m_MaskInput
            End Get
            Set(ByVal value As String)
                m_MaskInput = value
                ' Only the mask's length counts here, and every character except '-' is taken as
                ' one digit. For example, "-nnn" gives a MaxLength of 4 and lets a leading minus
                ' through, while an empty or Nothing mask gives 32767. Infragistics instead reads
                ' the mask's placeholders and literals.
                Dim digits = If(value, "").Replace("-", "").Length
                m_Box.MaxLength = If(digits > 0, digits + If(If(value, "").StartsWith("-"), 1, 0), 32767)
            End Set
        End Property

        Public Property [MaxValue] As Object
        Public Property [MinValue] As Object
        ''' <summary>
        ''' PromptChar is only stored in this stub, so empty digit positions show no prompt
        ''' characters as they do in the Infragistics masked editors.
        ''' </summary>
        Public Property [PromptChar] As Char

        ' The number shown (an Integer) kept within MinValue and MaxValue, or Nothing when the box is
        ' empty; leaving the box shows that value.
        Public Property [Value] As Object
            Get
                Dim n As Integer
                If Not Integer.TryParse(m_Box.Text.Trim(), n) Then Return Nothing
                If MaxValue IsNot Nothing Then n = Math.Min(n, Convert.ToInt32(MaxValue))
                If MinValue IsNot Nothing Then n = Math.Max(n, Convert.ToInt32(MinValue))
                Return n
            End Get
            Set(ByVal value As Object)
                m_Box.Text = If(value Is Nothing OrElse TypeOf value Is DBNull, "", Convert.ToString(value))
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return m_Box.Text
            End Get
            Set(ByVal value As String)
                m_Box.Text = value
            End Set
        End Property

        Public Sub [SelectAll]()
            m_Box.SelectAll()
        End Sub

        Public Shadows Function Focus() As Boolean
            Return m_Box.Focus()
        End Function

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            ' Focus given to the editor itself goes on to the box (which raises GotFocus here).
            If ContainsFocus AndAlso Not m_Box.Focused Then
                m_Box.Focus()
            Else
                MyBase.OnGotFocus(e)
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub BoxKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            OnKeyPress(e)
            If e.Handled Then Return
            ' Digits only (and a leading minus when the mask allows it).
            If Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Return
            If e.KeyChar = "-"c AndAlso If(m_MaskInput, "").StartsWith("-") Then Return
            e.Handled = True
        End Sub

        Private Sub OnSpin(ByVal item As SpinButtonItem)
            m_Box.Focus()
            RaiseEvent EditorSpinButtonClick(Me, New SpinButtonClickEventArgs(item))
        End Sub

        ' Up and down arrows; up = PreviousItem, down = NextItem.
        Private Class SpinButtons
            Inherits Control

            Public Event Spin(ByVal item As SpinButtonItem)

            Public Sub New()
                SetStyle(ControlStyles.Selectable, False)
                SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            End Sub

            Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
                Dim h = Height \ 2
                ControlPaint.DrawScrollButton(e.Graphics, New Rectangle(0, 0, Width, h), ScrollButton.Up, ButtonState.Normal)
                ControlPaint.DrawScrollButton(e.Graphics, New Rectangle(0, h, Width, Height - h), ScrollButton.Down, ButtonState.Normal)
            End Sub

            Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
                MyBase.OnMouseDown(e)
                If e.Button <> MouseButtons.Left OrElse Not Enabled Then Return
                RaiseEvent Spin(If(e.Y < Height \ 2, SpinButtonItem.PreviousItem, SpinButtonItem.NextItem))
            End Sub
        End Class
    End Class

    ' A DateTimePicker; Value and DateTime are the same date.
    Public Class UltraDateTimeEditor
        Inherits System.Windows.Forms.DateTimePicker
        Implements System.ComponentModel.ISupportInitialize

        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Property [DateTime] As Date
            Get
                Return MyBase.Value
            End Get
            Set(ByVal value As Date)
                MyBase.Value = value
            End Set
        End Property

        Public Shadows Property [Value] As Object
            Get
                Return MyBase.Value
            End Get
            Set(ByVal value As Object)
                ' Nothing or DBNull leaves the shown date unchanged in this stub. The Infragistics
                ' editor can hold a null Value instead.
                If value Is Nothing OrElse TypeOf value Is DBNull Then Return
                MyBase.Value = Convert.ToDateTime(value)
            End Set
        End Property
    End Class

    ' A colour swatch; a click opens a ColorDialog. Value is the chosen Color.
    Public Class UltraColorPicker
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Private m_Color As Color = Color.Black

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            Size = New Size(100, 21)
        End Sub

        Public Sub [BeginInit]() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub [EndInit]() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Property [Color] As Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As Color)
                m_Color = value
                Invalidate()
            End Set
        End Property

        Public Property [DefaultColor] As Color

        Public Property [Value] As Object
            Get
                Return m_Color
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is Color Then Color = DirectCast(value, Color)
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(If(Enabled, SystemColors.Window, SystemColors.Control))
            Dim swatch As New Rectangle(3, 3, Math.Max(Height - 6, 4) * 2, Math.Max(Height - 6, 4))
            Using b As New SolidBrush(m_Color)
                e.Graphics.FillRectangle(b, swatch)
            End Using
            e.Graphics.DrawRectangle(SystemPens.ControlDark, swatch)
            Dim name = If(m_Color.IsNamedColor, m_Color.Name, String.Format("{0}, {1}, {2}", m_Color.R, m_Color.G, m_Color.B))
            TextRenderer.DrawText(e.Graphics, name, Font, New Rectangle(swatch.Right + 4, 0, Width - swatch.Right - 4, Height), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Sunken)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using dlg As New ColorDialog()
                dlg.Color = m_Color
                If dlg.ShowDialog(FindForm()) = DialogResult.OK Then Color = dlg.Color
            End Using
        End Sub
    End Class

    ' A PictureBox; the program paints into it. BorderStyle draws an Infragistics border.
    Public Class UltraPictureBox
        Inherits System.Windows.Forms.PictureBox

        Private m_Border As Infragistics.Win.UIElementBorderStyle

        ''' <summary>
        ''' BorderShadowColor is only held in this stub and never drawn.
        ''' </summary>
        Public Property [BorderShadowColor] As System.Drawing.Color

        Public Shadows Property [BorderStyle] As Infragistics.Win.UIElementBorderStyle
            Get
                Return m_Border
            End Get
            Set(ByVal value As Infragistics.Win.UIElementBorderStyle)
                m_Border = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Infragistics.Win.Borders.Draw(e.Graphics, New Rectangle(0, 0, Width - 1, Height - 1), m_Border)
        End Sub
    End Class

    Public Class EditorButtonsCollection
        Private ReadOnly m_List As New List(Of EditorButtonBase)
        Friend Event Changed As EventHandler

        Public Function [Add](ByVal button As EditorButtonBase) As Integer
            m_List.Add(button)
            RaiseEvent Changed(Me, EventArgs.Empty)
            Return m_List.Count - 1
        End Function

        Friend ReadOnly Property HasSpin As Boolean
            Get
                Return m_List.Exists(Function(b) TypeOf b Is SpinEditorButton)
            End Get
        End Property
    End Class

    Public Class EditorButtonBase
    End Class

    Public Class SpinEditorButton
        Inherits EditorButtonBase
        Public Sub New()
        End Sub
    End Class

    ' The program compares with CType(0, ...) = step down and CType(1, ...) = step up.
    Public Enum SpinButtonItem
        [NextItem] = 0
        [PreviousItem] = 1
    End Enum

    Public Class SpinButtonClickEventArgs
        Inherits System.EventArgs

        Private ReadOnly m_Type As SpinButtonItem

        Friend Sub New(ByVal type As SpinButtonItem)
            m_Type = type
        End Sub

        Public ReadOnly Property [ButtonType] As SpinButtonItem
            Get
                Return m_Type
            End Get
        End Property
    End Class
End Namespace

Namespace Global.Infragistics.Win.UltraWinMaskedEdit
    Public Class UltraMaskedEdit
        Inherits System.Windows.Forms.MaskedTextBox
    End Class
End Namespace

Namespace Global.Infragistics.Win.UltraWinProgressBar
    ' A ProgressBar that clamps Value into Minimum..Maximum instead of throwing.
    Public Class UltraProgressBar
        Inherits System.Windows.Forms.ProgressBar

        Private m_Style As ProgressBarStyle

        ''' <summary>
        ''' BorderStyle and TextVisible are only held in this stub, so no progress text is painted.
        ''' The Infragistics bar shows its text when TextVisible is True.
        ''' </summary>
        Public Property [BorderStyle] As Infragistics.Win.UIElementBorderStyle
        Public Property [TextVisible] As Boolean

        Public Shadows Property [Maximum] As Integer
            Get
                Return MyBase.Maximum
            End Get
            Set(ByVal value As Integer)
                MyBase.Maximum = Math.Max(value, MyBase.Minimum)
            End Set
        End Property

        Public Shadows Property [Minimum] As Integer
            Get
                Return MyBase.Minimum
            End Get
            Set(ByVal value As Integer)
                MyBase.Minimum = Math.Min(Math.Max(value, 0), MyBase.Maximum)
            End Set
        End Property

        Public Shadows Property [Value] As Integer
            Get
                Return MyBase.Value
            End Get
            Set(ByVal value As Integer)
                MyBase.Value = Math.Min(Math.Max(value, MyBase.Minimum), MyBase.Maximum)
            End Set
        End Property

        Public Shadows Property [Style] As ProgressBarStyle
            Get
                Return m_Style
            End Get
            Set(ByVal value As ProgressBarStyle)
                m_Style = value
                MyBase.Style = If(value = ProgressBarStyle.Segmented, System.Windows.Forms.ProgressBarStyle.Blocks, System.Windows.Forms.ProgressBarStyle.Continuous)
            End Set
        End Property
    End Class

    Public Enum ProgressBarStyle
        [Default]
        [Continuous]
        [Segmented]
    End Enum
End Namespace

Namespace Global.Infragistics.Win.UltraWinStatusBar
    ' A status bar (docked at the bottom) that lays out its panels left to right: text panels are
    ' painted, control panels place their control (added to Controls by the designer) in the panel.
    ' With no panels it shows its Text.
    Public Class UltraStatusBar
        Inherits System.Windows.Forms.Control

        Private ReadOnly m_Panels As StatusPanelsCollection
        Private ReadOnly m_Tips As New ToolTip()

        Public Sub New()
            m_Panels = New StatusPanelsCollection(Me)
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            SetStyle(ControlStyles.Selectable, False)
            Dock = DockStyle.Bottom
            Size = New Size(200, 23)
        End Sub

        Public ReadOnly Property [Panels] As StatusPanelsCollection
            Get
                Return m_Panels
            End Get
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Tips.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ' Panel rectangles: fixed panels take their width, spring panels share what is left.
        Friend Function PanelBounds() As List(Of Rectangle)
            Dim result As New List(Of Rectangle)
            Dim widths As New List(Of Integer)
            Dim springs = 0
            Dim used = 0
            For Each p In m_Panels.Items
                Dim w = 0
                ' Every sizing mode except Spring takes PreferredWidth here. Adjustable panels
                ' cannot be resized by the user as they can in Infragistics.
                If p.SizingMode = PanelSizingMode.Spring Then
                    springs += 1
                Else
                    w = p.PreferredWidth(Font)
                End If
                widths.Add(w)
                used += w + 2
            Next
            Dim spare = Math.Max(ClientSize.Width - used, 0)
            Dim x = 0
            For i = 0 To widths.Count - 1
                Dim w = widths(i)
                If m_Panels.Items(i).SizingMode = PanelSizingMode.Spring Then w = spare \ springs
                result.Add(New Rectangle(x, 1, w, ClientSize.Height - 2))
                x += w + 2
            Next
            Return result
        End Function

        Friend Sub PanelsChanged()
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf PanelsChanged))
                Return
            End If
            PerformLayout()
            Invalidate()
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim bounds = PanelBounds()
            For i = 0 To bounds.Count - 1
                Dim p = m_Panels.Items(i)
                If p.Control IsNot Nothing AndAlso p.Style = PanelStyle.Control Then
                    Dim r = bounds(i)
                    r.Inflate(-1, -1)
                    p.Control.Bounds = r
                    m_Tips.SetToolTip(p.Control, p.ToolTipText)
                End If
            Next
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            Dim flags = TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix
            If m_Panels.Items.Count = 0 Then
                TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(2, 0, Width - 4, Height), ForeColor, flags)
                Return
            End If
            Dim bounds = PanelBounds()
            For i = 0 To bounds.Count - 1
                Dim p = m_Panels.Items(i)
                Dim r = bounds(i)
                If p.Style <> PanelStyle.Control OrElse p.Control Is Nothing Then
                    Dim back = If(p.Appearance IsNot Nothing AndAlso Not p.Appearance.BackColor.IsEmpty, p.Appearance.BackColor, BackColor)
                    Dim fore = If(p.Appearance IsNot Nothing AndAlso Not p.Appearance.ForeColor.IsEmpty, p.Appearance.ForeColor, ForeColor)
                    Using b As New SolidBrush(back)
                        e.Graphics.FillRectangle(b, r)
                    End Using
                    TextRenderer.DrawText(e.Graphics, p.Text, Font, Rectangle.Inflate(r, -2, 0), fore, flags)
                End If
                Infragistics.Win.Borders.Draw(e.Graphics, New Rectangle(r.X, r.Y, r.Width - 1, r.Height - 1), If(p.BorderStyle = Infragistics.Win.UIElementBorderStyle.Default, Infragistics.Win.UIElementBorderStyle.Inset, p.BorderStyle))
            Next
        End Sub
    End Class

    Public Class StatusPanelsCollection
        Private ReadOnly m_Owner As UltraStatusBar
        Private ReadOnly m_List As New List(Of UltraStatusPanel)

        Friend Sub New(ByVal owner As UltraStatusBar)
            m_Owner = owner
        End Sub

        Friend ReadOnly Property Items As List(Of UltraStatusPanel)
            Get
                Return m_List
            End Get
        End Property

        Public Sub [AddRange](ByVal panels As UltraStatusPanel())
            For Each p In panels
                p.Owner = m_Owner
                m_List.Add(p)
            Next
            m_Owner.PanelsChanged()
        End Sub

        Default Public ReadOnly Property [Item](ByVal index As Integer) As UltraStatusPanel
            Get
                Return m_List(index)
            End Get
        End Property

        ' Unknown keys throw, as a keyed collection does.
        Default Public ReadOnly Property [Item](ByVal key As String) As UltraStatusPanel
            Get
                Dim p = m_List.Find(Function(x) String.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase))
                If p Is Nothing Then Throw New ArgumentException("No status panel with key '" & key & "'.", "key")
                Return p
            End Get
        End Property
    End Class

    Public Class UltraStatusPanel
        Private m_Text As String = ""
        Private m_Width As Integer
        Private m_Control As Control
        Friend Owner As UltraStatusBar

        Public Sub New()
        End Sub

        Public Property [Appearance] As Infragistics.Win.Appearance
        Public Property [BorderStyle] As Infragistics.Win.UIElementBorderStyle
        Public Property [Key] As String
        Public Property [SizingMode] As PanelSizingMode
        Public Property [Style] As PanelStyle
        Public Property [ToolTipText] As String

        Public Property [Control] As System.Windows.Forms.Control
            Get
                Return m_Control
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                m_Control = value
                Changed()
            End Set
        End Property

        Public Property [Text] As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = If(value, "")
                Changed()
            End Set
        End Property

        Public Property [Width] As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                m_Width = value
                Changed()
            End Set
        End Property

        ' Width for a non-spring panel: as set, else the hosted control's or the text's width.
        Friend Function PreferredWidth(ByVal font As Font) As Integer
            If m_Width > 0 Then Return m_Width
            If Style = PanelStyle.Control AndAlso m_Control IsNot Nothing Then Return m_Control.Width + 2
            Return Math.Max(TextRenderer.MeasureText(m_Text, font).Width + 8, 20)
        End Function

        Private Sub Changed()
            If Owner IsNot Nothing Then Owner.PanelsChanged()
        End Sub
    End Class

    Public Enum PanelStyle
        [Text]
        [Control]
    End Enum

    Public Enum PanelSizingMode
        [Default]
        [Fixed]
        [Spring]
        [Automatic]
        [Adjustable]
    End Enum
End Namespace

Namespace Global.Infragistics.Win.UltraWinScrollBar
    ' Look of a scroll bar (held only; the host uses standard scroll bars).
    Public Class ScrollBarLook
        Public Sub New()
        End Sub
        Public Property [Appearance] As Infragistics.Win.Appearance
    End Class
End Namespace
