''' <summary>
''' Dialog that edits one questionnaire field. The caller sets HelpComment, FieldOption, Required
''' and DropDownValues before showing it, because only the Load handler copies them into the
''' controls. Drop-down values live in a private table while the dialog is open. They go back into
''' the DropDownValues string only when OK succeeds.
''' </summary>
Public Class frmQuestionnaireFieldProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix for every Trace and LogError message, so log lines name the form and the method.
    ''' </summary>
    Private Const cMyClass As String = "frmQuestionnaireFieldProperties."

    Public Property HelpComment() As String
        Get
            HelpComment = m_HelpComment
        End Get
        Set(ByVal Value As String)
            m_HelpComment = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by m_FieldOption, which ReadAttributes rewrites every time a radio button changes.
    ''' Cancel puts back the option that Load found, so a caller reading this after Cancel sees the
    ''' one it passed in.
    ''' </summary>
    Public Property FieldOption() As FieldOptions
        Get
            FieldOption = m_FieldOption
        End Get
        Set(ByVal Value As FieldOptions)
            m_FieldOption = Value
        End Set
    End Property

    Public Property Required() As Boolean
        Get
            Required = m_Required
        End Get
        Set(ByVal Value As Boolean)
            m_Required = Value
        End Set
    End Property

    ''' <summary>
    ''' Drop-down values as one string, each value followed by a '#'. For example "Red#Green#" holds
    ''' two values in that order. Load splits it on '#' and SaveAttributes rebuilds it in the same
    ''' shape.
    ''' </summary>
    Public Property DropDownValues() As String
        Get
            DropDownValues = m_DropDownValues
        End Get
        Set(ByVal Value As String)
            m_DropDownValues = Value
        End Set
    End Property

    ''' <summary>
    ''' The dialog shows these four options as two radio groups. ReadOnly, FreeText and "Drop down
    ''' list" are one group. "Pick only" and "Pick or free text" are the second group, which counts
    ''' only when "Drop down list" is chosen.
    ''' </summary>
    Public Enum FieldOptions
        [ReadOnly]
        FreeText
        DropDownPickOnly
        DropDownPickOrFree
    End Enum

    Private m_HelpComment As String
    Private m_FieldOption As FieldOptions
    Private m_LoadedFieldOption As FieldOptions
    Private m_Required As Boolean
    ''' <summary>
    ''' Starts as an empty string rather than Nothing so that the Split in Load still works if the
    ''' caller never sets DropDownValues.
    ''' </summary>
    Private m_DropDownValues As String = ""
    ''' <summary>
    ''' Working copy of the drop-down values, with columns Value and Order. Order is a 1-based
    ''' position and is the only thing that decides the saved sequence.
    ''' </summary>
    Private m_dtDropDownValues As DataTable
    ''' <summary>
    ''' View over m_dtDropDownValues, sorted by Order, which the grid is bound to. Grid row indexes
    ''' are used directly as indexes into this view, so the two must stay in step.
    ''' </summary>
    Private m_dvDropDownValues As DataView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles form loading
    '
    '*******************************************************************************
    Private Sub frmQuestionnaireFieldProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Trace.WriteLine(cMyClass & "frmQuestionnaireFieldProperties_Load")

        Try

            Dim dr As DataRow
            Dim ValueOrder As Int32
            Dim DropDownValue As String
            Dim tmp() As String

            m_LoadedFieldOption = m_FieldOption

            txtHelpComment.Text = m_HelpComment

            chkRequired.Checked = m_Required

            ' Splitting "Red#Green#" gives "Red", "Green" and a trailing empty piece. The loop
            ' below skips empty pieces, so the trailing '#' and any "##" produce no rows.
            tmp = m_DropDownValues.Split(New Char() {CType("#", Char)})

            m_dtDropDownValues = New DataTable
            m_dtDropDownValues.Columns.Add("Value", Type.GetType("System.String"))
            m_dtDropDownValues.Columns.Add("Order", Type.GetType("System.Int32"))

            ' Positions are numbered from 1 in string order. "Red#Green#" becomes Red with Order 1
            ' and Green with Order 2.
            ValueOrder = 1
            For Each DropDownValue In tmp
                If DropDownValue.Length > 0 Then
                    dr = m_dtDropDownValues.NewRow
                    dr("Value") = DropDownValue
                    dr("Order") = ValueOrder
                    m_dtDropDownValues.Rows.Add(dr)
                    ValueOrder += 1
                End If
            Next

            ' DataViewRowState.CurrentRows leaves out rows deleted through the Remove button, so
            ' they disappear from the grid at once.
            m_dvDropDownValues = New DataView(m_dtDropDownValues, Nothing, "Order", DataViewRowState.CurrentRows)
            grdDropDownValues.DataSource = m_dvDropDownValues

            grdDropDownValues.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
            grdDropDownValues.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            grdDropDownValues.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide

            grdDropDownValues.DisplayLayout.Bands(0).ColHeadersVisible = False
            ' Allows one selected row at a time. Remove and the up/down buttons act only on
            ' Selected.Rows(0).
            grdDropDownValues.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1
            grdDropDownValues.DisplayLayout.Bands(0).Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
            grdDropDownValues.DisplayLayout.Bands(0).Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            grdDropDownValues.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

            'Hide all fields
            For ValueOrder = 0 To m_dtDropDownValues.Columns.Count - 1
                grdDropDownValues.DisplayLayout.Bands(0).Columns(ValueOrder).Hidden = True
            Next

            ' Show the required fields
            grdDropDownValues.DisplayLayout.Bands(0).Columns("Value").Hidden = False
            grdDropDownValues.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn

            ' Must run after the table is built. Setting radio buttons here raises their
            ' CheckedChanged handlers, which call ReadAttributes and can in turn call
            ' SetAttributes again.
            SetAttributes()

        Catch ex As Exception
            LogError(cMyClass & "frmQuestionnaireFieldProperties_Load", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Changes the controls depending on the attributes
    '
    '*******************************************************************************
    Private Sub SetAttributes()

        Trace.WriteLine(cMyClass & "SetAttributes")

        Try

            ' Puts the controls in line with m_FieldOption. The drop-down groups are enabled only
            ' for the two drop-down options.
            Select Case m_FieldOption

                Case FieldOptions.ReadOnly
                    grpDropDownListOptions.Enabled = False
                    grpDropDownValues.Enabled = False
                    btnReadOnly.Checked = True
                    ' Resets the sub-option to "Pick only" whenever a non-drop-down option is
                    ' shown. Switching back to "Drop down list" then starts from pick-only.
                    btnPickOnly.Checked = True
                    ' A read-only field cannot be required, so the box is cleared as well as
                    ' disabled. The cleared value is what SaveAttributes stores on OK.
                    chkRequired.Checked = False
                    chkRequired.Enabled = False

                Case FieldOptions.FreeText
                    grpDropDownListOptions.Enabled = False
                    grpDropDownValues.Enabled = False
                    btnFreeText.Checked = True
                    btnPickOnly.Checked = True
                    chkRequired.Enabled = True

                Case FieldOptions.DropDownPickOnly
                    grpDropDownListOptions.Enabled = True
                    grpDropDownValues.Enabled = True
                    btnDropDownList.Checked = True
                    btnPickOnly.Checked = True
                    chkRequired.Enabled = True

                Case FieldOptions.DropDownPickOrFree
                    grpDropDownListOptions.Enabled = True
                    grpDropDownValues.Enabled = True
                    btnDropDownList.Checked = True
                    btnPickOrFreeText.Checked = True
                    chkRequired.Enabled = True

            End Select

        Catch ex As Exception
            LogError(cMyClass & "SetAttributes", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Saves the attributes to properties before closing
    '
    '*******************************************************************************
    Private Function SaveAttributes() As Boolean

        Trace.WriteLine(cMyClass & "SaveAttributes")

        ' Starts as False so that any exception caught below leaves the dialog open, since
        ' btnOK_Click hides the form only on True.
        SaveAttributes = False

        Dim dr As DataRow
        Dim DropDownValue As String
        Dim bNoPickList As Boolean
        Dim drs() As DataRow
        Dim Message As frmShowMessage

        Try

            ' Select with the "Order" sort returns the current rows in position order, leaving out
            ' deleted rows. The rebuilt string therefore follows what the grid showed. The string
            ' is rebuilt whatever option is chosen, so the values are kept even for read-only or
            ' free-text fields.
            drs = m_dtDropDownValues.Select(Nothing, "Order")

            ' Create the drop down list string
            bNoPickList = False
            m_DropDownValues = ""
            For Each dr In drs
                DropDownValue = ""
                If Not dr.IsNull("Value") Then
                    DropDownValue = CType(dr("Value"), String)
                    ' Each value is followed by '#'. Rows Red (1) and Green (2) produce
                    ' "Red#Green#". This matches how Load splits it and relies on values never
                    ' containing '#'.
                    m_DropDownValues = m_DropDownValues & DropDownValue & "#"
                End If
            Next

            ' The order of these tests matters. SetAttributes leaves "Pick only" checked for
            ' read-only and free-text fields, so btnPickOnly is tested only after those two
            ' options are ruled out.
            If btnReadOnly.Checked Then
                m_FieldOption = FieldOptions.ReadOnly

            ElseIf btnFreeText.Checked Then
                m_FieldOption = FieldOptions.FreeText

            ElseIf btnPickOnly.Checked Then
                m_FieldOption = FieldOptions.DropDownPickOnly
                If m_DropDownValues.Length = 0 Then
                    bNoPickList = True
                End If

            Else

                m_FieldOption = FieldOptions.DropDownPickOrFree
                If m_DropDownValues.Length = 0 Then
                    bNoPickList = True
                End If

            End If

            ' A drop-down with no values is refused. The message is shown, the function returns
            ' False and the dialog stays open for the user to add values.
            If bNoPickList Then
                Message = New frmShowMessage
                Message.Text = "Edit field"
                Message.Message = "No values have been added to drop down list"
                Message.ShowDialog(Me)
            Else
                ' Help comment and Required are copied back only here. Cancel leaves the originals in
                ' place.
                m_HelpComment = txtHelpComment.Text
                m_Required = chkRequired.Checked
                SaveAttributes = True
            End If


        Catch ex As Exception
            LogError(cMyClass & "SaveAttributes", ex, False)
        End Try

    End Function

    '*******************************************************************************
    '
    ' Purpose: Reads the attributes
    '
    '*******************************************************************************
    Private Sub ReadAttributes()

        Trace.WriteLine(cMyClass & "ReadAttributes")

        ' Reads the radio buttons into m_FieldOption and then calls SetAttributes to redraw the
        ' controls. This is the path every radio-button change takes.
        Try

            If btnReadOnly.Checked Then
                m_FieldOption = FieldOptions.ReadOnly

            ElseIf btnFreeText.Checked Then
                m_FieldOption = FieldOptions.FreeText

            ElseIf btnDropDownList.Checked Then
                If btnPickOnly.Checked Then
                    m_FieldOption = FieldOptions.DropDownPickOnly
                Else
                    m_FieldOption = FieldOptions.DropDownPickOrFree
                End If
            End If

            SetAttributes()

        Catch ex As Exception
            LogError(cMyClass & "ReadAttributes", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles changes to the drop down list radio buttons
    '
    '*******************************************************************************
    Private Sub btnReadOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReadOnly.CheckedChanged

        Trace.WriteLine(cMyClass & "btnReadOnly_CheckedChanged")

        ' CheckedChanged fires both for the button being cleared and for the one being set. Acting
        ' only on the newly checked one runs ReadAttributes once per change. The four handlers
        ' below follow the same rule.
        If btnReadOnly.Checked Then
            ReadAttributes()
        End If

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles changes to the drop down list radio buttons
    '
    '*******************************************************************************
    Private Sub btnFreeText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFreeText.CheckedChanged

        Trace.WriteLine(cMyClass & "btnFreeText_CheckedChanged")

        If btnFreeText.Checked Then
            ReadAttributes()
        End If

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles changes to the drop down list radio buttons
    '
    '*******************************************************************************
    Private Sub btnDropDownList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDropDownList.CheckedChanged

        Trace.WriteLine(cMyClass & "btnDropDownList_CheckedChanged")

        If btnDropDownList.Checked Then
            ReadAttributes()
        End If

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles changes to the drop down list radio buttons
    '
    '*******************************************************************************
    Private Sub btnPickOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPickOnly.CheckedChanged

        Trace.WriteLine(cMyClass & "btnPickOnly_CheckedChanged")

        If btnPickOnly.Checked Then
            ReadAttributes()
        End If

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles changes to the drop down list radio buttons
    '
    '*******************************************************************************
    Private Sub btnPickOrFreeText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPickOrFreeText.CheckedChanged

        Trace.WriteLine(cMyClass & "btnPickOrFreeText_CheckedChanged")

        If btnPickOrFreeText.Checked Then
            ReadAttributes()
        End If

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the cancel button press
    '
    '*******************************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        ' On a dialog shown with ShowDialog, setting DialogResult ends the modal loop and returns
        ' Cancel to the caller. The form object and its properties remain available.
        m_FieldOption = m_LoadedFieldOption
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the help button press
    '
    '*******************************************************************************
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            ' The help file name comes from UserSettings. F1 opens the same file through the
            ' KeyDown handler below.
            Help.ShowHelp(Me, UserSettings.HelpFileName)

        Catch ex As Exception
            LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the OK button press
    '
    '*******************************************************************************
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The trace text reuses the name btnCancel_Click, so OK presses appear under that name in
        ' the trace.
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        ' The dialog closes only when SaveAttributes succeeds. An empty drop-down list or a caught
        ' exception keeps it open with nothing returned.
        If SaveAttributes() Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the key press in the drop down value control 
    '
    '*******************************************************************************
    Private Sub txtDropDownValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDropDownValue.KeyPress
        Trace.WriteLine(cMyClass & "txtDropDownValue_KeyPress")

        ' Do not allow the # char in the control
        If CType(e.KeyChar, String) = "#" Then
            e.Handled = True
        End If

        ' Pressing Enter in the value box adds the value, the same as clicking Add.
        If e.KeyChar = ControlChars.Cr Then
            AddDropDown()
        End If
    End Sub

    '*******************************************************************************
    '
    ' Purpose: Changes the state of the add button
    '
    '*******************************************************************************
    Private Sub txtDropDownValue_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDropDownValue.ValueChanged
        Trace.WriteLine(cMyClass & "txtDropDownValue_ValueChanged")
        ' Add is enabled only while there is text to add. Clearing the box in AddDropDown
        ' therefore also disables it through this handler.
        If txtDropDownValue.Text.Length > 0 Then
            btnAddDropDown.Enabled = True
        Else
            btnAddDropDown.Enabled = False
        End If
    End Sub

    '*******************************************************************************
    '
    ' Purpose: Adds a drop down item from the text box to the data grid
    '
    '*******************************************************************************
    Private Sub AddDropDown()

        Trace.WriteLine(cMyClass & "AddDropDown")

        Dim dr As DataRow
        Dim MaxOrder As Int32
        Dim obj As Object

        Try

            txtDropDownValue.Text = txtDropDownValue.Text.Replace("#", "")
            If txtDropDownValue.Text.Length > 0 Then
                dr = m_dtDropDownValues.NewRow()
                ' Compute returns DBNull when the table has no rows. The type test then skips the
                ' assignment and MaxOrder stays 0, so the first value gets Order 1.
                obj = m_dtDropDownValues.Compute("MAX(Order)", Nothing)
                If obj.GetType Is GetType(System.Int32) Then
                    MaxOrder = CType(obj, Integer)
                End If

                dr("Value") = txtDropDownValue.Text
                ' New values always go to the end. With Orders 1 and 3 left after a removal, the
                ' new row gets 4. Gaps are harmless because only the sort order is saved.
                dr("Order") = MaxOrder + 1
                m_dtDropDownValues.Rows.Add(dr)
                txtDropDownValue.Text = ""
                btnAddDropDown.Enabled = False
            End If

        Catch ex As Exception
            LogError(cMyClass & "AddDropDown", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the add button press
    '
    '*******************************************************************************
    Private Sub btnAddDropDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDropDown.Click
        Trace.WriteLine(cMyClass & "btnAddDropDown_Click")
        AddDropDown()
    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the remove item button press
    '
    '*******************************************************************************
    Private Sub btnRemoveDropDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveDropDown.Click
        Trace.WriteLine(cMyClass & "btnRemoveDropDown_Click")
        Dim idx As Integer

        Try
            ' Does nothing if no row is selected. Otherwise the single selected row's grid index
            ' picks the matching row in the sorted view.
            If grdDropDownValues.Selected.Rows.Count > 0 Then
                idx = grdDropDownValues.Selected.Rows(0).Index
                ' Remove is disabled before the delete because the deleted row leaves the view and
                ' nothing stays selected.
                btnRemoveDropDown.Enabled = False
                ' Delete on the view row marks the table row deleted. The view stops showing it
                ' and SaveAttributes' Select skips it.
                m_dvDropDownValues(idx).Delete()
            End If
        Catch ex As Exception
            LogError(cMyClass & "btnRemoveDropDown_Click", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the field up button
    '
    '*******************************************************************************
    Private Sub btnFieldUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldUp.Click
        Trace.WriteLine(cMyClass & "btnFieldUp_Click")
        Dim dr1 As DataRowView
        Dim dr2 As DataRowView
        Dim tmp As Integer
        Dim idx As Integer

        Try
            ' EnableUpDownButtons disables this button on the first row, so idx - 1 is at least 0
            ' whenever the button can be clicked.
            If grdDropDownValues.Selected.Rows.Count = 0 Then Exit Sub
            idx = grdDropDownValues.Selected.Rows(0).Index
            dr1 = m_dvDropDownValues(idx)
            dr2 = m_dvDropDownValues(idx - 1)
            ' Moves the row by swapping its Order with the row above. With A(1), B(2), C(3) and C
            ' selected at index 2, C gets 2 and B gets 3. The view re-sorts to A, C, B, and C is
            ' reselected at index 1.
            tmp = CInt(dr1("Order"))
            ' Grid painting is suspended while the two Order values are swapped, and the view
            ' re-sorts after each edit.
            grdDropDownValues.BeginUpdate()
            dr1.BeginEdit()
            dr1("Order") = dr2("Order")
            dr1.EndEdit()
            dr2.BeginEdit()
            dr2("Order") = tmp
            dr2.EndEdit()
            grdDropDownValues.EndUpdate()
            grdDropDownValues.Selected.Rows.Clear()
            ' The selection is moved to follow the row to its new index. EnableUpDownButtons then
            ' updates the buttons for that position.
            grdDropDownValues.Rows(idx - 1).Selected = True
            EnableUpDownButtons()

        Catch ex As Exception
            LogError(cMyClass & "btnFieldUp_Click", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the field down button
    '
    '*******************************************************************************
    Private Sub btnFieldDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldDown.Click
        Trace.WriteLine(cMyClass & "btnFieldDown_Click")
        Dim dr1 As DataRowView
        Dim dr2 As DataRowView
        Dim tmp As Integer
        Dim idx As Integer

        Try
            ' Mirror of btnFieldUp_Click. The button is disabled on the last row, so idx + 1 is
            ' always a valid view index when it is clicked.
            If grdDropDownValues.Selected.Rows.Count = 0 Then Exit Sub
            idx = grdDropDownValues.Selected.Rows(0).Index
            dr1 = m_dvDropDownValues(idx)
            dr2 = m_dvDropDownValues(idx + 1)
            ' Swaps Order with the row below. A(1), B(2), C(3) with A selected at index 0 becomes
            ' B(1), A(2), C(3), and A is reselected at index 1.
            tmp = CInt(dr1("Order"))
            grdDropDownValues.BeginUpdate()
            dr1.BeginEdit()
            dr1("Order") = dr2("Order")
            dr1.EndEdit()
            dr2.BeginEdit()
            dr2("Order") = tmp
            dr2.EndEdit()
            grdDropDownValues.EndUpdate()
            grdDropDownValues.Selected.Rows.Clear()
            grdDropDownValues.Rows(idx + 1).Selected = True
            EnableUpDownButtons()

        Catch ex As Exception
            LogError(cMyClass & "btnFieldDown_Click", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Sets the enabled state of the field buttons
    '
    '*******************************************************************************
    Private Sub EnableUpDownButtons()
        ' The trace and log text here reuse the name btnFieldDown_Click.
        Trace.WriteLine(cMyClass & "btnFieldDown_Click")
        Dim idx As Integer

        Try
            ' With a row selected, Remove is enabled. Up is disabled on the first row and Down on
            ' the last row. With a single row both arrows are off. With no selection all three are
            ' off.
            If grdDropDownValues.Selected.Rows.Count > 0 Then
                btnRemoveDropDown.Enabled = True
                idx = grdDropDownValues.Selected.Rows(0).Index
                If idx = 0 Then
                    btnFieldUp.Enabled = False
                Else
                    btnFieldUp.Enabled = True
                End If
                If idx < grdDropDownValues.Rows.Count - 1 Then
                    btnFieldDown.Enabled = True
                Else
                    btnFieldDown.Enabled = False
                End If
            Else
                btnRemoveDropDown.Enabled = False
                btnFieldUp.Enabled = False
                btnFieldDown.Enabled = False
            End If

        Catch ex As Exception
            LogError(cMyClass & "btnFieldDown_Click", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the grids before cell activate event
    '
    '*******************************************************************************
    Private Sub grdDropDownValues_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles grdDropDownValues.BeforeCellActivate
        Trace.WriteLine(cMyClass & "grdDropDownValues_BeforeCellActivate")
        Dim idx As Integer

        Try
            ' Stops cells from being activated, so values cannot be edited in place. The click
            ' instead selects the whole row, which raises AfterSelectChange.
            idx = e.Cell.Row.Index
            grdDropDownValues.Selected.Rows.Clear()
            grdDropDownValues.Rows(idx).Selected = True
            e.Cancel = True

        Catch ex As Exception
            LogError(cMyClass & "grdDropDownValues_BeforeCellActivate", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the grids after select change event
    '
    '*******************************************************************************
    Private Sub grdDropDownValues_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles grdDropDownValues.AfterSelectChange
        Trace.WriteLine(cMyClass & "grdDropDownValues_AfterSelectChange")

        Try
            ' Runs after every selection change, so Remove and the arrows always match the current
            ' selection.
            EnableUpDownButtons()

        Catch ex As Exception
            LogError(cMyClass & "grdDropDownValues_AfterSelectChange", ex, False)
        End Try

    End Sub

    '*******************************************************************************
    '
    ' Purpose: Handles the key press event
    '
    '*******************************************************************************
    Private Sub frmQuestionnaireFieldProperties_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Trace.WriteLine(cMyClass & "frmQuestionnaireFieldProperties_KeyDown")

        ' KeyPreview is set on the form, so F1 reaches this handler whichever control has focus.
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)

            Catch ex As Exception
                LogError(cMyClass & "frmQuestionnaireFieldProperties_KeyDown", ex, False)
            End Try
        End If

    End Sub
End Class
