Imports Infragistics.Win

Partial Public Class frmPageSetup
    Inherits System.Windows.Forms.Form

    ' Declarations
    Private Const cMyClass As String = "frmPageSetup."
    ''' <summary>
    ''' Pixel size of the preview box. Load replaces these defaults with the width and height of
    ''' UltraPictureBox1, and Paint computes every line position from them.
    ''' </summary>
    Private m_PreviewX As Integer = 10
    Private m_PreviewY As Integer = 10
    ''' <summary>
    ''' Width and height of the chosen paper in hundredths of an inch, as
    ''' System.Drawing.Printing.PaperSize reports them. cboPageSize_ValueChanged sets them, and the
    ''' defaults of 100 hold only until a size is selected.
    ''' </summary>
    Private m_MaxX As Integer = 100
    Private m_MaxY As Integer = 100
    ''' <summary>
    ''' Each flag is set True by its editor's GotFocus handler and False by its LostFocus handler.
    ''' While a flag is True, Paint draws that editor's line with the 2 pixel pen instead of the 1
    ''' pixel pen.
    ''' </summary>
    Private m_MarginLeftHasFocus As Boolean
    Private m_MarginRightHasFocus As Boolean
    Private m_MarginTopHasFocus As Boolean
    Private m_MarginBottomHasFocus As Boolean
    Private m_HeaderHasFocus As Boolean
    Private m_FooterHasFocus As Boolean
    ''' <summary>
    ''' This value only appears in the trace line written at the end of Paint.
    ''' </summary>
    Private m_Error As Boolean = False
    ''' <summary>
    ''' Both flags start False. The Print and Print preview buttons set one of them before closing
    ''' with DialogResult.OK, and that is how the caller tells a plain OK apart from a print or
    ''' preview request. Nothing in this class sets them back to False.
    ''' </summary>
    Private m_PrintRequested As Boolean = False
    Private m_PrintPreviewRequested As Boolean = False
    ''' <summary>
    ''' Load's catch block fills this with the exception message when it ends the dialog with
    ''' DialogResult.Abort.
    ''' </summary>
    Private m_ErrorMessage As String = ""

    ''' <summary>
    ''' The caller reads this after the dialog returns OK to decide whether to print straight away.
    ''' </summary>
    Public Property PrintRequested() As Boolean
        Get
            Return m_PrintRequested
        End Get
        Set(ByVal Value As Boolean)
            m_PrintRequested = Value
        End Set
    End Property

    ''' <summary>
    ''' The caller reads this after the dialog returns OK to decide whether to open a preview. The
    ''' Print preview button is the only place in this class that sets it.
    ''' </summary>
    Public Property PrintPreviewRequested() As Boolean
        Get
            Return m_PrintPreviewRequested
        End Get
        Set(ByVal Value As Boolean)
            m_PrintPreviewRequested = Value
        End Set
    End Property

    ''' <summary>
    ''' Stays an empty string unless Load failed. When it is set, the dialog result is Abort.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal Value As String)
            m_ErrorMessage = Value
        End Set
    End Property

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent only builds the controls. The combo lists and the saved values are
    ''' loaded later, by the Load handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Copies the saved UserSettings into the controls, fills the paper size and paper source lists
    ''' from the default printer, and fills the four alignment combos. Any exception stops the rest
    ''' of the setup. The message is then kept in m_ErrorMessage and the dialog closes with Abort,
    ''' so the caller is never left with a half-loaded form.
    ''' </summary>
    Private Sub frmPageSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("frmPageSetup.frmPageSetup_Load")
        Dim i As Integer
        Dim PageSize As Printing.PaperSize
        Dim PaperConfig As Printing.PaperSource
        Dim PrintDoc As Printing.PrintDocument
        Dim papersizes As Printing.PrinterSettings.PaperSizeCollection
        Dim papersource As Printing.PrinterSettings.PaperSourceCollection
        Dim DefSize As Integer
        Dim DefConfig As Integer

        Try
            ' With the designer size of 120 by 152, Paint gets a right margin line at x=110 and a
            ' bottom reference of 142.
            m_PreviewX = Me.UltraPictureBox1.Width
            m_PreviewY = Me.UltraPictureBox1.Height

            ' Both radio buttons are set explicitly, with portrait as the exact opposite of the
            ' saved landscape flag, so exactly one of them starts checked.
            Me.rbtnLandscape.Checked = UserSettings.Page_Landscape
            Me.rbtnportrait.Checked = UserSettings.Page_Landscape = False

            ' The editor accepts 0 to 999. As the label on the form explains, 0 means the report
            ' may span as many pages as it needs.
            txtScaleing.Value = UserSettings.Page_FitWidthToPages

            ' The six margin editors accept 1 to 999 (the MinValue and MaxValue set in the
            ' designer).
            txtMarginLeft.Value = UserSettings.Page_MarginLeft
            txtMarginRight.Value = UserSettings.Page_MarginRight
            txtMarginTop.Value = UserSettings.Page_MarginTop
            txtMarginBottom.Value = UserSettings.Page_MarginBottom
            txtMarginHeader.Value = UserSettings.Page_MarginHeader
            txtMarginFooter.Value = UserSettings.Page_MarginFooter

            '' Get all paper sizes from printer
            PrintDoc = New Printing.PrintDocument
            ' A new PrintDocument with no printer name set uses the default printer. Each item
            ' keeps the whole PaperSize object as its DataValue and the PaperName as its display
            ' text, so the handler for a changed selection can read the paper's dimensions.
            papersizes = PrintDoc.PrinterSettings.PaperSizes
            Me.cboPageSize.Items.Clear()
            For Each PageSize In papersizes
                cboPageSize.Items.Add(PageSize, PageSize.PaperName)
            Next
            ' The printer's default paper size. It is used below only when the saved size name is
            ' not in the list.
            PageSize = PrintDoc.DefaultPageSettings.PaperSize
            DefSize = -1
            ' try and find out currently selected paper size

            For i = 0 To cboPageSize.Items.Count - 1
                ' The saved name wins and stops the loop. Otherwise the index of the printer's
                ' default is remembered. Example: the list is Letter, A4, Legal, the default is
                ' Letter, and the saved name is A4. At i=0 DefSize becomes 0, and at i=1 A4
                ' matches and is selected. If the saved name were B5, the loop would end with
                ' DefSize 0.
                If cboPageSize.Items(i).DisplayText = UserSettings.Page_PagerSize Then
                    cboPageSize.SelectedIndex = i
                    Exit For
                    ' Set default
                ElseIf cboPageSize.Items(i).DisplayText = PageSize.PaperName Then
                    DefSize = i
                End If
            Next
            ' Falls back to the printer default only when no saved name matched. If neither name
            ' is found, SelectedIndex stays at -1 and no size is shown as chosen.
            If cboPageSize.SelectedIndex = -1 And DefSize <> -1 Then cboPageSize.SelectedIndex = DefSize

            ' *********** Paper source configuration
            papersource = PrintDoc.PrinterSettings.PaperSources
            cboPaperSource.Clear()
            For Each PaperConfig In papersource
                ' Same pattern as the paper sizes: the PaperSource object is the DataValue and its
                ' SourceName is the display text that gets matched and saved.
                cboPaperSource.Items.Add(PaperConfig, PaperConfig.SourceName)
            Next
            PaperConfig = PrintDoc.DefaultPageSettings.PaperSource
            DefConfig = -1
            ' try and find out currently selected paper config
            For i = 0 To cboPaperSource.Items.Count - 1
                ' Matched by SourceName exactly as the paper size is. The saved source is
                ' preferred, and the printer's default source is used only as a fallback.
                If cboPaperSource.Items(i).DisplayText = UserSettings.Page_PaperSource Then
                    cboPaperSource.SelectedIndex = i
                    Exit For
                    ' Set default
                ElseIf cboPaperSource.Items(i).DisplayText = PaperConfig.SourceName Then
                    DefConfig = i
                End If
            Next
            If cboPaperSource.SelectedIndex = -1 And DefConfig <> -1 Then cboPaperSource.SelectedIndex = DefConfig
            ' Setup the header page 
            Me.chkHeader.Checked = UserSettings.Page_HeaderRequired
            ' Assigning Checked on either header check box can raise CheckedChanged. That runs
            ' SetupHeaderPage, which enables and shows the header controls to match.
            Me.chkHeaderText.Checked = UserSettings.Page_HeaderTextReq
            Me.txtHeader.Text = UserSettings.Page_HeaderText
            ' The order in which items are added fixes their indices: 0 Centre, 1 Left, 2 Right.
            ' The Select Case below depends on that order. Example: a saved HAlign.Right selects
            ' index 2. Any value other than Left or Right, including Default, falls to Centre.
            Me.cbHeaderHoz.Items.Add(HAlign.Center, "Centre")
            Me.cbHeaderHoz.Items.Add(HAlign.Left, "Left")
            Me.cbHeaderHoz.Items.Add(HAlign.Right, "Right")
            Select Case UserSettings.Page_HeaderHAlign
                Case HAlign.Left
                    cbHeaderHoz.SelectedIndex = 1
                Case HAlign.Right
                    cbHeaderHoz.SelectedIndex = 2
                Case Else
                    cbHeaderHoz.SelectedIndex = 0
            End Select
            ' Indices here are 0 Middle, 1 Bottom, 2 Top. Every value other than Bottom or Top
            ' selects Middle, so every alignment combo always ends up with a selection.
            Me.cbHeaderVert.Items.Add(VAlign.Middle, "Middle")
            Me.cbHeaderVert.Items.Add(VAlign.Bottom, "Bottom")
            Me.cbHeaderVert.Items.Add(VAlign.Top, "Top")
            Select Case UserSettings.Page_HeaderVAlign
                Case VAlign.Bottom
                    cbHeaderVert.SelectedIndex = 1
                Case VAlign.Top
                    cbHeaderVert.SelectedIndex = 2
                Case Else
                    cbHeaderVert.SelectedIndex = 0
            End Select

            ' The footer is loaded the same way as the header, with the same item orders and the
            ' same index mapping.
            Me.chkFooter.Checked = UserSettings.Page_FooterRequired
            Me.chkFooterText.Checked = UserSettings.Page_FooterTextReq
            Me.txtFooter.Text = UserSettings.Page_FooterText
            Me.cbFooterHoz.Items.Add(HAlign.Center, "Centre")
            Me.cbFooterHoz.Items.Add(HAlign.Left, "Left")
            Me.cbFooterHoz.Items.Add(HAlign.Right, "Right")
            Select Case UserSettings.Page_FooterHAlign
                Case HAlign.Left
                    cbFooterHoz.SelectedIndex = 1
                Case HAlign.Right
                    cbFooterHoz.SelectedIndex = 2
                Case Else
                    cbFooterHoz.SelectedIndex = 0
            End Select
            Me.cbFooterVert.Items.Add(VAlign.Middle, "Middle")
            Me.cbFooterVert.Items.Add(VAlign.Bottom, "Bottom")
            Me.cbFooterVert.Items.Add(VAlign.Top, "Top")
            Select Case UserSettings.Page_FooterVAlign
                Case VAlign.Bottom
                    cbFooterVert.SelectedIndex = 1
                Case VAlign.Top
                    cbFooterVert.SelectedIndex = 2
                Case Else
                    cbFooterVert.SelectedIndex = 0
            End Select
        Catch ex As Exception
            Trace.WriteLine("frmPageSetup.frmPageSetup_Load Err " & ex.Message)
            m_ErrorMessage = ex.Message
            ' Abort, together with ErrorMessage, tells the caller that the settings could not be
            ' shown.
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Hide()
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmPageSetup.btnCancel_Click")
        ' Nothing is written to UserSettings, so the values saved before this dialog opened stay
        ' as they were.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine("frmPageSetup.btnOK_Click")
        ' Settings are written before DialogResult is set. That way they are already stored when
        ' the caller's ShowDialog returns.
        SaveUserSettings()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Writes every control back into UserSettings, in the same groups that Load reads them. It
    ''' runs as one Try block, so an exception partway through leaves the earlier fields saved and
    ''' the later ones unchanged. The exception is logged, not rethrown, and the calling button
    ''' still closes the dialog with OK.
    ''' </summary>
    Private Sub SaveUserSettings()
        Trace.WriteLine("frmPageSetup.SaveUserSettings")
        Try

            ' ******************* Page 1 settings *************************
            UserSettings.Page_Landscape = Me.rbtnLandscape.Checked
            ' CInt turns the editor's numeric Value into the integer type that the settings store.
            UserSettings.Page_FitWidthToPages = CInt(txtScaleing.Value)


            ' ***************** Page 2 *********************************
            UserSettings.Page_MarginLeft = CInt(txtMarginLeft.Value)
            UserSettings.Page_MarginRight = CInt(txtMarginRight.Value)
            UserSettings.Page_MarginTop = CInt(txtMarginTop.Value)
            UserSettings.Page_MarginBottom = CInt(txtMarginBottom.Value)
            UserSettings.Page_MarginHeader = CInt(txtMarginHeader.Value)
            UserSettings.Page_MarginFooter = CInt(txtMarginFooter.Value)
            ' Paper size and source are saved by their display names. These are the PaperName and
            ' SourceName that Load compares against the next time the dialog opens.
            UserSettings.Page_PagerSize = cboPageSize.Text
            UserSettings.Page_PaperSource = cboPaperSource.Text

            UserSettings.Page_HeaderRequired = Me.chkHeader.Checked
            UserSettings.Page_HeaderTextReq = Me.chkHeaderText.Checked
            UserSettings.Page_HeaderText = Me.txtHeader.Text
            ' DataValue holds the HAlign enum added in Load, so the enum is stored and not the
            ' display word. Load always selects an item in each alignment combo, so SelectedIndex
            ' is a valid index here.
            UserSettings.Page_HeaderHAlign = CType(cbHeaderHoz.Items(cbHeaderHoz.SelectedIndex).DataValue, HAlign)
            UserSettings.Page_HeaderVAlign = CType(cbHeaderVert.Items(cbHeaderVert.SelectedIndex).DataValue, VAlign)

            UserSettings.Page_FooterRequired = Me.chkFooter.Checked
            UserSettings.Page_FooterTextReq = Me.chkFooterText.Checked
            UserSettings.Page_FooterText = Me.txtFooter.Text
            ' The footer alignments are cast back to HAlign and VAlign in the same way.
            UserSettings.Page_FooterHAlign = CType(cbFooterHoz.Items(cbFooterHoz.SelectedIndex).DataValue, HAlign)
            UserSettings.Page_FooterVAlign = CType(cbFooterVert.Items(cbFooterVert.SelectedIndex).DataValue, VAlign)
        Catch ex As Exception
            Utils.LogError(cMyClass & "SaveUserSettings", ex, False)
        End Try
    End Sub
    ''' <summary>
    ''' Runs whenever the selection changes, including when Load sets SelectedIndex. It reads the
    ''' PaperSize stored as the item's DataValue. If there is no selected item, the trace line
    ''' throws and the empty Catch ignores it, so m_MaxX and m_MaxY keep their previous values.
    ''' </summary>
    Private Sub cboPageSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPageSize.ValueChanged
        Dim PaperSize As System.Drawing.Printing.PaperSize
        Try
            Trace.WriteLine("frmPageSetup.cboPageSize_ValueChanged " & Me.cboPageSize.SelectedItem.DisplayText)
            ' Set start print margins
            PaperSize = CType(Me.cboPageSize.SelectedItem.DataValue, System.Drawing.Printing.PaperSize)
            m_MaxX = PaperSize.Width
            m_MaxY = PaperSize.Height

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves the value one step within MinValue and MaxValue. Example: at 999, NextItem leaves 999,
    ''' and at 0, PreviousItem leaves 0. Any other button type writes the value back unchanged.
    ''' </summary>
    Private Sub txtScaleing_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtScaleing.EditorSpinButtonClick
        Trace.WriteLine("frmPageSetup.txtScaleing_EditorSpinButtonClick")
        Dim Value As Integer = CInt(txtScaleing.Value)
        Dim MaxValue As Integer = CInt(txtScaleing.MaxValue)
        Dim MinValue As Integer = CInt(txtScaleing.MinValue)
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem Then
            If Value > MinValue Then Value = Value - 1
        End If
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem Then
            If Value < MaxValue Then Value = Value + 1
        End If
        txtScaleing.Value = Value
    End Sub

    Private Sub UltraPictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles UltraPictureBox1.Paint
        Try
            Dim PenBlack As New Pen(Color.Black, 1)
            Dim PenBlackBig As New Pen(Color.Black, 2)
            Dim x1Left As Integer = 10
            Dim x2Right As Integer = m_PreviewX - 10
            Dim y1Top As Integer = 10
            Dim y2Bottom As Integer = m_PreviewY - 10
            Dim y1Header As Integer = y1Top + 20
            Dim y2Footer As Integer = y2Bottom - 20

            ' Coordinates end at the size minus 1 because the last pixel row and column of the box
            ' are at width-1 and height-1.
            If m_MarginLeftHasFocus Then e.Graphics.DrawLine(PenBlackBig, x1Left, 0, x1Left, m_PreviewY - 1) Else e.Graphics.DrawLine(PenBlack, x1Left, 0, x1Left, m_PreviewY - 1)
            If m_MarginRightHasFocus Then e.Graphics.DrawLine(PenBlackBig, x2Right, 0, x2Right, m_PreviewY - 1) Else e.Graphics.DrawLine(PenBlack, x2Right, 0, x2Right, m_PreviewY - 1)
            If m_MarginTopHasFocus Then e.Graphics.DrawLine(PenBlackBig, 0, y1Top - 1, m_PreviewX - 1, y1Top - 1) Else e.Graphics.DrawLine(PenBlack, 0, y1Top - 1, m_PreviewX - 1, y1Top - 1)
            If m_MarginBottomHasFocus Then e.Graphics.DrawLine(PenBlackBig, 0, y2Bottom - 1, m_PreviewX - 1, y2Bottom - 1) Else e.Graphics.DrawLine(PenBlack, 0, y2Bottom - 1, m_PreviewX - 1, y2Bottom - 1)
            If m_HeaderHasFocus Then e.Graphics.DrawLine(PenBlackBig, 0, y1Header - 1, m_PreviewX - 1, y1Header - 1) Else e.Graphics.DrawLine(PenBlack, 0, y1Header - 1, m_PreviewX - 1, y1Header - 1)
            If m_FooterHasFocus Then e.Graphics.DrawLine(PenBlackBig, 0, y2Footer - 1, m_PreviewX - 1, y2Footer - 1) Else e.Graphics.DrawLine(PenBlack, 0, y2Footer - 1, m_PreviewX - 1, y2Footer - 1)

            ' The two pens are created on every paint, so they are disposed here to free their GDI
            ' handles.
            PenBlack.Dispose()
            PenBlackBig.Dispose()
            Trace.WriteLine("frmPageSetup.UltraPictureBox1_Paint " & "Status " & m_Error)
        Catch ex As Exception
            Utils.LogError(cMyClass & "UltraPictureBox1_Paint", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same clamped step as txtScaleing, but this editor's minimum is 1, so the bottom margin never
    ''' spins below 1.
    ''' </summary>
    Private Sub txtMarginBottom_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtMarginBottom.EditorSpinButtonClick
        Trace.WriteLine("frmPageSetup.txtMarginBottom_EditorSpinButtonClick")
        Dim Value As Integer = CInt(txtMarginBottom.Value)
        Dim MaxValue As Integer = CInt(txtMarginBottom.MaxValue)
        Dim MinValue As Integer = CInt(txtMarginBottom.MinValue)
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem Then
            If Value > MinValue Then Value = Value - 1
        End If
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem Then
            If Value < MaxValue Then Value = Value + 1
        End If
        txtMarginBottom.Value = Value
    End Sub

    ''' <summary>
    ''' Same clamped step, bounded by the left margin editor's 1 to 999 range.
    ''' </summary>
    Private Sub txtMarginLeft_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtMarginLeft.EditorSpinButtonClick
        Trace.WriteLine("frmPageSetup.txtMarginLeft_EditorSpinButtonClick")
        Dim Value As Integer = CInt(txtMarginLeft.Value)
        Dim MaxValue As Integer = CInt(txtMarginLeft.MaxValue)
        Dim MinValue As Integer = CInt(txtMarginLeft.MinValue)
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem Then
            If Value > MinValue Then Value = Value - 1
        End If
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem Then
            If Value < MaxValue Then Value = Value + 1
        End If
        txtMarginLeft.Value = Value
    End Sub

    ''' <summary>
    ''' Same clamped step, bounded by the right margin editor's 1 to 999 range.
    ''' </summary>
    Private Sub txtMarginRight_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtMarginRight.EditorSpinButtonClick
        Trace.WriteLine("frmPageSetup.txtMarginRight_EditorSpinButtonClick")
        Dim Value As Integer = CInt(txtMarginRight.Value)
        Dim MaxValue As Integer = CInt(txtMarginRight.MaxValue)
        Dim MinValue As Integer = CInt(txtMarginRight.MinValue)
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem Then
            If Value > MinValue Then Value = Value - 1
        End If
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem Then
            If Value < MaxValue Then Value = Value + 1
        End If
        txtMarginRight.Value = Value
    End Sub

    ''' <summary>
    ''' Same clamped step, bounded by the top margin editor's 1 to 999 range.
    ''' </summary>
    Private Sub txtMarginTop_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtMarginTop.EditorSpinButtonClick
        Trace.WriteLine("frmPageSetup.txtMarginTop_EditorSpinButtonClick")
        Dim Value As Integer = CInt(txtMarginTop.Value)
        Dim MaxValue As Integer = CInt(txtMarginTop.MaxValue)
        Dim MinValue As Integer = CInt(txtMarginTop.MinValue)
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem Then
            If Value > MinValue Then Value = Value - 1
        End If
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem Then
            If Value < MaxValue Then Value = Value + 1
        End If
        txtMarginTop.Value = Value
    End Sub

    ''' <summary>
    ''' This handler is wired to txtMarginHeader, the header margin editor, not to the txtHeader
    ''' text box. It applies the same clamped step.
    ''' </summary>
    Private Sub txtHeader_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtMarginHeader.EditorSpinButtonClick
        Trace.WriteLine("frmPageSetup.txtHeader_EditorSpinButtonClick")
        Dim Value As Integer = CInt(txtMarginHeader.Value)
        Dim MaxValue As Integer = CInt(txtMarginHeader.MaxValue)
        Dim MinValue As Integer = CInt(txtMarginHeader.MinValue)
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem Then
            If Value > MinValue Then Value = Value - 1
        End If
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem Then
            If Value < MaxValue Then Value = Value + 1
        End If
        txtMarginHeader.Value = Value
    End Sub

    ''' <summary>
    ''' This handler is wired to txtMarginFooter, the footer margin editor, not to the txtFooter
    ''' text box. It applies the same clamped step.
    ''' </summary>
    Private Sub txtFooter_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtMarginFooter.EditorSpinButtonClick
        Trace.WriteLine("frmPageSetup.txtFooter_EditorSpinButtonClick")
        Dim Value As Integer = CInt(txtMarginFooter.Value)
        Dim MaxValue As Integer = CInt(txtMarginFooter.MaxValue)
        Dim MinValue As Integer = CInt(txtMarginFooter.MinValue)
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem Then
            If Value > MinValue Then Value = Value - 1
        End If
        If e.ButtonType = Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem Then
            If Value < MaxValue Then Value = Value + 1
        End If
        txtMarginFooter.Value = Value
    End Sub

    ''' <summary>
    ''' One handler serves all six margin editors. The focus handlers below only set flags, and this
    ''' Invalidate is what makes the preview redraw with the current thick line.
    ''' </summary>
    Private Sub txtMarginLeft_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginLeft.ValueChanged, txtMarginRight.ValueChanged, txtMarginTop.ValueChanged, txtMarginBottom.ValueChanged, _
     txtMarginHeader.ValueChanged, txtMarginFooter.ValueChanged
        Me.UltraPictureBox1.Invalidate()
    End Sub

    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview1.Click
        Trace.WriteLine("frmPageSetup.btnPrintPreview_Click")
        ' The flag is set and the settings are saved before the dialog closes. That way the caller
        ' finds both the request and the new settings once ShowDialog returns OK.
        Me.PrintPreviewRequested = True
        SaveUserSettings()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint1.Click
        Trace.WriteLine("frmPageSetup.btnPrint_Click")
        ' This follows the same order as the preview button, but sets PrintRequested instead.
        Me.PrintRequested = True
        SaveUserSettings()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub txtMarginLeft_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginLeft.GotFocus
        ' Each GotFocus and LostFocus pair below toggles the flag that Paint checks to pick the
        ' thick pen for its margin line.
        Me.m_MarginLeftHasFocus = True
    End Sub
    Private Sub txtMarginLeft_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginLeft.LostFocus
        Me.m_MarginLeftHasFocus = False
    End Sub

    Private Sub txtMarginRight_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginRight.GotFocus
        Me.m_MarginRightHasFocus = True
    End Sub
    Private Sub txtMarginRight_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginRight.LostFocus
        Me.m_MarginRightHasFocus = False
    End Sub

    Private Sub txtMarginTop_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginTop.GotFocus
        Me.m_MarginTopHasFocus = True
    End Sub
    Private Sub txtMarginTop_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginTop.LostFocus
        Me.m_MarginTopHasFocus = False
    End Sub

    Private Sub txtMarginBottom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginBottom.GotFocus
        Me.m_MarginBottomHasFocus = True
    End Sub
    Private Sub txtMarginBottom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginBottom.LostFocus
        Me.m_MarginBottomHasFocus = False
    End Sub

    ''' <summary>
    ''' Wired to txtMarginHeader. The flag makes Paint draw the header line thick.
    ''' </summary>
    Private Sub txtHeader_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginHeader.GotFocus
        Me.m_HeaderHasFocus = True
    End Sub
    Private Sub txtHeader_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginHeader.LostFocus
        Me.m_HeaderHasFocus = False
    End Sub


    ''' <summary>
    ''' Wired to txtMarginFooter. The flag makes Paint draw the footer line thick.
    ''' </summary>
    Private Sub txtFooter_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginFooter.GotFocus
        Me.m_FooterHasFocus = True
    End Sub
    Private Sub txtFooter_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMarginFooter.LostFocus
        Me.m_FooterHasFocus = False
    End Sub
    ''' <summary>
    ''' Both header check boxes go through SetupHeaderPage, so the two settings are always applied
    ''' together.
    ''' </summary>
    Private Sub chkHeader_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHeader.CheckedChanged
        Trace.WriteLine("frmPageSetup.chkHeader_CheckedChanged")
        SetupHeaderPage()
    End Sub

    Private Sub chkHeaderText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHeaderText.CheckedChanged
        Trace.WriteLine("frmPageSetup.chkHeaderText_CheckedChanged")
        SetupHeaderPage()
    End Sub

    ''' <summary>
    ''' Makes two independent choices. chkHeader enables or disables every header control.
    ''' chkHeaderText switches between text mode and logo mode. In text mode the alignment combos
    ''' show, Browse is hidden and the label reads Header Text. In logo mode Browse shows, the
    ''' alignment controls hide and the label reads Logo Path. txtHeader holds the text or the path,
    ''' depending on the mode.
    ''' </summary>
    Private Sub SetupHeaderPage()
        Trace.WriteLine("frmPageSetup.SetupHeaderFooterPage")
        ' Setup header page
        If chkHeader.Checked Then
            chkHeaderText.Enabled = True
            cbHeaderHoz.Enabled = True
            cbHeaderVert.Enabled = True
            lblHeaderHorizAlign.Enabled = True
            lblHeaderVertAlign.Enabled = True
            lblHeaderTextLogo.Enabled = True
            btnHeaderBrowse.Enabled = True
            txtHeader.Enabled = True
        Else
            chkHeaderText.Enabled = False
            cbHeaderHoz.Enabled = False
            cbHeaderVert.Enabled = False
            lblHeaderHorizAlign.Enabled = False
            lblHeaderVertAlign.Enabled = False
            lblHeaderTextLogo.Enabled = False
            btnHeaderBrowse.Enabled = False
            txtHeader.Enabled = False
        End If
        ' Visibility is decided separately from Enabled. Unchecking Header while in logo mode
        ' leaves Browse visible but disabled.
        If Me.chkHeaderText.Checked Then
            btnHeaderBrowse.Visible = False
            Me.lblHeaderTextLogo.Text = "Header Text"
            Me.lblHeaderHorizAlign.Visible = True
            Me.cbHeaderHoz.Visible = True
            Me.lblHeaderVertAlign.Visible = True
            Me.cbHeaderVert.Visible = True
        Else
            btnHeaderBrowse.Visible = True
            Me.lblHeaderTextLogo.Text = "Logo Path"
            Me.lblHeaderHorizAlign.Visible = False
            Me.cbHeaderHoz.Visible = False
            Me.lblHeaderVertAlign.Visible = False
            Me.cbHeaderVert.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Both footer check boxes go through SetupFooterPage, just as the header check boxes do.
    ''' </summary>
    Private Sub chkFooter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFooter.CheckedChanged
        Trace.WriteLine("frmPageSetup.chkFooter_CheckedChanged")
        SetupFooterPage()
    End Sub

    Private Sub chkFooterText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFooterText.CheckedChanged
        Trace.WriteLine("frmPageSetup.chkFooterText_CheckedChanged")
        SetupFooterPage()
    End Sub

    ''' <summary>
    ''' Mirrors SetupHeaderPage for the footer. chkFooter controls Enabled, and chkFooterText
    ''' chooses between text mode with alignment and logo mode with Browse.
    ''' </summary>
    Private Sub SetupFooterPage()
        Trace.WriteLine("frmPageSetup.SetupFooterPage")
        ' Setup footer page
        If chkFooter.Checked Then
            chkFooterText.Enabled = True
            cbFooterHoz.Enabled = True
            cbFooterVert.Enabled = True
            lblFooterHorizAlign.Enabled = True
            lblFooterVertAlign.Enabled = True
            lblFooterTextLogo.Enabled = True
            btnFooterBrowse.Enabled = True
            txtFooter.Enabled = True
        Else
            chkFooterText.Enabled = False
            cbFooterHoz.Enabled = False
            cbFooterVert.Enabled = False
            lblFooterHorizAlign.Enabled = False
            lblFooterVertAlign.Enabled = False
            lblFooterTextLogo.Enabled = False
            btnFooterBrowse.Enabled = False
            txtFooter.Enabled = False
        End If
        If Me.chkFooterText.Checked Then
            btnFooterBrowse.Visible = False
            Me.lblFooterTextLogo.Text = "Footer Text"
            Me.lblFooterHorizAlign.Visible = True
            Me.cbFooterHoz.Visible = True
            Me.lblFooterVertAlign.Visible = True
            Me.cbFooterVert.Visible = True
        Else
            btnFooterBrowse.Visible = True
            Me.lblFooterTextLogo.Text = "Logo Path"
            Me.lblFooterHorizAlign.Visible = False
            Me.cbFooterHoz.Visible = False
            Me.lblFooterVertAlign.Visible = False
            Me.cbFooterVert.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' KeyPreview is set on the form, so F1 reaches this handler even while a child control has
    ''' focus. A failure to open help is logged and the dialog stays open.
    ''' </summary>
    Private Sub frmPageSetup_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F1 Then
            Try
                Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As System.Exception
                Utils.LogError(cMyClass & "frmPageSetup_KeyDown", ex, False)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Lets the user pick an existing file and puts its full path into txtHeader. From there it is
    ''' saved as the header text on OK or Print. Cancelling the file dialog leaves the text box
    ''' unchanged.
    ''' </summary>
    Private Sub btnHeaderBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHeaderBrowse.Click
        Try
            Dim dlg As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
            dlg.Title = "Select report to load"
            dlg.Filter = "jpg files (*.gif)|*.gif|All files (*.*)|*.*"
            ' FilterIndex is 1-based, so the first filter pair, *.gif, is the one applied when the
            ' dialog opens.
            dlg.FilterIndex = 1
            dlg.CheckFileExists = True
            ' The file dialog starts in the Reports folder under UserSettings.UserBase.
            ' RestoreDirectory puts the process's current directory back after the dialog closes.
            dlg.InitialDirectory = UserSettings.UserBase & "\Reports"
            dlg.RestoreDirectory = True

            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                txtHeader.Text = dlg.FileName    'filename selected by user
            End If

        Catch ex As System.Exception
            Utils.LogError(cMyClass & "btnHeaderBrowse_Click", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Same as the header Browse button, except that the chosen path goes into txtFooter and is
    ''' saved as the footer text.
    ''' </summary>
    Private Sub btnFooterBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFooterBrowse.Click
        Try
            Dim dlg As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
            dlg.Title = "Select report to load"
            dlg.Filter = "jpg files (*.gif)|*.gif|All files (*.*)|*.*"
            dlg.FilterIndex = 1
            dlg.CheckFileExists = True
            dlg.InitialDirectory = UserSettings.UserBase & "\Reports"
            dlg.RestoreDirectory = True

            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                txtFooter.Text = dlg.FileName    'filename selected by user
            End If

        Catch ex As System.Exception
            Utils.LogError(cMyClass & "btnFooterBrowse_Click", ex, False)
        End Try
    End Sub
End Class
