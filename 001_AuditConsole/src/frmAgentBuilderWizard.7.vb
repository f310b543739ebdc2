Imports Infragistics.Win.UltraWinGrid

Partial Public Class frmAgentBuilderWizard
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Add/Remove Questionnaires"

    'Take the selected question from the available grid and add it to the current selected page.
    Private Sub AddQuestionnaireField()
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(AddQuestionnaireField))
        Try
            ' Needs a target page. With no page selected nothing happens and the buttons are not
            ' refreshed.
            If grdPages.Selected.Rows.Count <= 0 Then Return

            ' The limit is checked against the grid before anything changes, so a full page shows
            ' the message and the field stays in the available list.
            If grdSelectedFields.Rows.Count >= cMaxFieldsPerPage Then
                Me.ErrorMaxFieldsPerPage()
                Return
            End If

            Dim nIndex As Integer = grdPages.Selected.Rows(0).Index
            Dim dvRow As DataRowView = m_dvPages(nIndex)
            Dim nPageRef As Integer = CType(dvRow("PageNo"), Integer)
            Dim sPageRef As String = CType(dvRow("PageName"), String)

            ' A page with PageNo 0 or an empty name is not accepted as a target. 0 and "" are
            ' exactly the values the remove code writes to mark a field as unassigned.
            If nPageRef > 0 AndAlso sPageRef.Length > 0 AndAlso grdAvailableFields.Selected.Rows.Count > 0 Then
                nIndex = grdAvailableFields.Selected.Rows(0).Index
                ' New fields go to the end of the page: FieldOrder becomes one more than the
                ' highest order already on it.
                Dim nMaxOrder As Integer = 1
                For Each dvSel As DataRowView In m_dvSelectedFields
                    If Not dvSel.Row.IsNull("FieldOrder") Then nMaxOrder = Math.Max(nMaxOrder, CType(dvSel("FieldOrder"), Integer) + 1)
                Next
                Dim dv As DataRowView = m_dvAvailableFields(nIndex)
                Dim nFieldID As Integer = CType(dv("FieldID"), Integer)

                ' BeginEdit and EndEdit commit the three columns together, so the views see the
                ' row once, with page and order already set.
                dv.BeginEdit()
                dv("PageNo") = nPageRef
                dv("PageName") = sPageRef
                dv("FieldOrder") = nMaxOrder
                dv.EndEdit()

                ' Also remove this fieldid from the drop down values datatable.
                Dim dr As DataRow
                ' Walks backwards so RemoveAt does not shift rows not yet visited. Every choice
                ' stored for this field is dropped, so a newly added field starts with no
                ' drop-down values.
                For nIndex = m_dtQuestionnaireDropDown.Rows.Count - 1 To 0 Step -1
                    dr = m_dtQuestionnaireDropDown.Rows(nIndex)

                    If dr.IsNull("FieldID") Then Continue For
                    If CType(dr("FieldID"), Integer) <> nFieldID Then Continue For

                    m_dtQuestionnaireDropDown.Rows.RemoveAt(nIndex)
                Next
            End If

            ' Runs even when no field was moved, so the button states reflect the current
            ' selection after every click.
            Me.EnableQuestionnaireButtons()

        Catch ex As Exception
            ' Errors are logged instead of rethrown, so a failure partway through leaves any edits
            ' already made in place.
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(AddQuestionnaireField), ex, False)
        End Try

    End Sub


    Private Sub btnAddAllFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAllFields.Click
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnAddAllFields_Click))
        Try
            ' Add All fills the selected page up to the limit, taking fields from the top of the
            ' available list.
            If grdPages.Selected.Rows.Count = 0 Then Return

            Dim nIndex As Integer
            nIndex = grdPages.Selected.Rows(0).Index
            Dim dvPage As DataRowView = m_dvPages(nIndex)
            Dim nPageRef As Integer = CType(dvPage("PageNo"), Integer)
            Dim sPageRef As String = CType(dvPage("PageName"), String)

            If nPageRef > 0 AndAlso sPageRef.Length > 0 Then
                Dim nMaxOrder As Integer
                Dim dv As DataRowView

                ' Runs ten minus the current count times. With 7 fields on the page, nIndex goes
                ' from 0 to 2 and three fields are added. With 10 or more fields the range is
                ' empty and nothing is added.
                For nIndex = 0 To cMaxFieldsPerPage - 1 - grdSelectedFields.Rows.Count
                    ' Stops early when the available list runs out.
                    If grdAvailableFields.Rows.Count = 0 Then Exit For

                    ' FieldOrder is one more than the highest order already on the page, so it
                    ' counts up as the selected view grows.
                    nMaxOrder = 1
                    For Each dvSel As DataRowView In m_dvSelectedFields
                        If Not dvSel.Row.IsNull("FieldOrder") Then nMaxOrder = Math.Max(nMaxOrder, CType(dvSel("FieldOrder"), Integer) + 1)
                    Next
                    ' Always takes the first available row. Once its PageNo and PageName are set
                    ' it leaves the available view, and the next row moves up to index 0.
                    dv = m_dvAvailableFields(0)

                    dv.BeginEdit()
                    dv("PageNo") = nPageRef
                    dv("PageName") = sPageRef
                    dv("FieldOrder") = nMaxOrder
                    dv.EndEdit()
                Next

                ' Shows the limit message whenever the page ends up full, including when it was
                ' already full before the click.
                If grdSelectedFields.Rows.Count >= cMaxFieldsPerPage Then Me.ErrorMaxFieldsPerPage()
            End If

            Me.EnableQuestionnaireButtons()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnAddAllFields_Click), ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Modal notice owned by this form, shown when a page has reached the field limit.
    ''' </summary>
    Private Sub ErrorMaxFieldsPerPage()
        Dim f As frmShowMessage = New frmShowMessage
        f.Text = "User questionnaire"
        f.Message = "Maximum of 10 fields per page is allowed. To add further fields please create a new page."
        f.ShowDialog(Me)
        f.Dispose()
    End Sub

    Private Sub btnRemoveField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveField.Click
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnRemoveField_Click))
        Try
            ' Only the first selected row is removed, even when several rows are selected.
            If grdSelectedFields.Selected.Rows.Count <= 0 Then Return

            ' The grid row index is passed through unchanged as the index into m_dvSelectedFields.
            RemoveAvailableItem(grdSelectedFields.Selected.Rows(0).Index)
            EnableQuestionnaireButtons()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnRemoveField_Click), ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Unassigns one field by resetting PageNo to 0, PageName to "" and FieldOrder to 0, the values
    ''' that send it back to the available list. The remaining fields keep their FieldOrder values,
    ''' so removing order 2 from 1, 2, 3 leaves 1 and 3.
    ''' </summary>
    Private Sub RemoveAvailableItem(ByVal ItemIndex As Integer)
        'Take the selected field in the selected grid and remove it from the selected grid.
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(RemoveAvailableItem))
        Try
            ' An index outside the view throws here and the Catch logs it, so no data changes.
            Dim dvRow As DataRowView = m_dvSelectedFields(ItemIndex)
            dvRow.BeginEdit()
            dvRow("PageNo") = 0
            dvRow("PageName") = ""
            dvRow("FieldOrder") = 0
            dvRow.EndEdit()
        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(RemoveAvailableItem), ex, False)
        End Try
    End Sub

    Private Sub btnRenamePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenamePage.Click
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnRenamePage_Click))
        ' Uses the same rename path as a double-click on the page grid.
        RePagePage()
    End Sub

    Private Sub grdPages_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdPages.DoubleClick
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnRenamePage_Click))
        Me.RePagePage()
    End Sub

    Private Sub RePagePage()
        'Change the name of the selected page, the name is used as the panel header by the audit form.
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(RePagePage))
        Try
            If grdPages.Selected.Rows.Count = 0 Then Return

            Dim nGridRowIndex As Integer = grdPages.Selected.Rows(0).Index
            Dim dvDataView As DataRowView = m_dvPages(nGridRowIndex)

            Dim nPageRef As Integer = CType(dvDataView("PageNo"), Integer)
            Dim sPageName As String = CType(dvDataView("PageName"), String)

            Dim f As frmQuestionnaireNewPageName = New frmQuestionnaireNewPageName
            f.txtNewPageName.Text = sPageName
            ' The dialog is shown without an owner, and only an OK result changes anything.
            f.ShowDialog()
            If f.DialogResult = DialogResult.OK Then
                sPageName = f.txtNewPageName.Text

                ' The page row is renamed first, then every field row with this PageNo, so the
                ' page grid and the field data show the same name. An empty name is stored as
                ' entered, and the add methods then refuse that page because of their non-empty
                ' name check.
                dvDataView("PageName") = sPageName

                ' The filter is built from the integer page number, for example "PageNo = 3".
                ' Fields that have been removed carry PageNo 0 and so keep their old name
                ' untouched.
                Dim aDtRows() As DataRow = m_dtQuestionnaire.Select("PageNo = " & nPageRef)

                Dim drRow As DataRow
                For Each drRow In aDtRows
                    drRow("PageName") = sPageName
                Next
            End If
            f.Dispose()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(RePagePage), ex, False)
        End Try

    End Sub
#End Region

#Region "Modify Questionnaires"
    Private Sub btnRemoveAllFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAllFields.Click
        'Take the selected items in the selected grid and remove them from the selected grid.
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnRemoveAllFields_Click))
        Try
            If grdPages.Selected.Rows.Count = 0 Then Return

            Dim nGridRowIndex As Integer = grdPages.Selected.Rows(0).Index
            Dim dvRow As DataRowView = m_dvPages(nGridRowIndex)

            Dim nPageNo As Integer = CType(dvRow("PageNo"), Integer)
            Dim sPageName As String = CType(dvRow("PageName"), String)

            ' Runs only when the selected page has a valid number and name, but it then clears
            ' whatever m_dvSelectedFields currently holds.
            If nPageNo > 0 AndAlso sPageName.Length > 0 Then
                ' Ends only because each reset row drops out of m_dvSelectedFields. Count shrinks
                ' and the next row comes to index 0; if the view kept showing edited rows, this
                ' loop would never finish.
                While m_dvSelectedFields.Count > 0
                    Dim dvRow1 As DataRowView = m_dvSelectedFields(0)

                    dvRow1.BeginEdit()
                    dvRow1("PageNo") = 0
                    dvRow1("PageName") = ""
                    dvRow1("FieldOrder") = 0
                    dvRow1.EndEdit()
                End While
            End If

            EnableQuestionnaireButtons()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnRemoveAllFields_Click), ex, False)
        End Try
    End Sub

    Private Sub btnFieldUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldUp.Click
        'Move the selected field one place up on its page.
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnFieldUp_Click))
        Try
            If grdSelectedFields.Selected.Rows.Count = 0 Then Return

            Dim nGridRowIndex As Integer = grdSelectedFields.Selected.Rows(0).Index
            Dim dvRow As DataRowView = m_dvSelectedFields(nGridRowIndex)

            ' Needs a row above the selected one. On the first row the index is -1, so the indexer
            ' throws and the Catch logs it before any value changes.
            Dim dvRowUp As DataRowView = m_dvSelectedFields(nGridRowIndex - 1)

            ' Only the FieldOrder values are exchanged: with orders 2 and 3, the selected field
            ' takes 2 and its neighbour takes 3.
            Dim nTempField1 As Integer = CType(dvRow("FieldOrder"), Integer)

            ' Holds grid repainting while the two rows are edited, so the grid does not redraw
            ' between the first change and the second.
            grdSelectedFields.BeginUpdate()

            dvRow.BeginEdit()
            dvRow("FieldOrder") = dvRowUp("FieldOrder")
            dvRow.EndEdit()

            dvRowUp.BeginEdit()
            dvRowUp("FieldOrder") = nTempField1
            dvRowUp.EndEdit()

            grdSelectedFields.EndUpdate()

            grdSelectedFields.Selected.Rows.Clear()
            ' The selection moves to the row above, where the moved field appears when the view is
            ' ordered by FieldOrder.
            grdSelectedFields.Rows(nGridRowIndex - 1).Selected = True

            Me.EnableQuestionnaireButtons()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnFieldUp_Click), ex, False)
        End Try

    End Sub

    Private Sub btnFieldDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldDown.Click
        'Move the selected field one place down on its page.
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnFieldDown_Click))
        Try
            If grdSelectedFields.Selected.Rows.Count = 0 Then Return

            Dim nGridRowIndex As Integer = grdSelectedFields.Selected.Rows(0).Index
            Dim dvRow As DataRowView = m_dvSelectedFields(nGridRowIndex)
            ' On the last row, index + 1 is past the end, so the indexer throws and the Catch logs
            ' it with nothing changed.
            Dim dvRowDown As DataRowView = m_dvSelectedFields(nGridRowIndex + 1)

            Dim nTempField1 As Integer = CType(dvRow("FieldOrder"), Integer)

            grdSelectedFields.BeginUpdate()

            dvRow.BeginEdit()
            dvRow("FieldOrder") = dvRowDown("FieldOrder")
            dvRow.EndEdit()

            dvRowDown.BeginEdit()
            ' Gives the lower row the selected row's old order, completing the swap. For example,
            ' orders 4 and 5 become 5 and 4.
            dvRowDown("FieldOrder") = nTempField1
            dvRowDown.EndEdit()

            grdSelectedFields.EndUpdate()

            grdSelectedFields.Selected.Rows.Clear()
            ' The selection follows the field to the row below.
            grdSelectedFields.Rows(nGridRowIndex + 1).Selected = True

            Me.EnableQuestionnaireButtons()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnFieldDown_Click), ex, False)
        End Try

    End Sub

    Private Sub btnPageUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPageUp.Click
        'Move the selected page one place up.
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnPageUp_Click))
        Try
            If grdPages.Selected.Rows.Count = 0 Then Return

            Dim nGridRowIndex As Integer = grdPages.Selected.Rows(0).Index
            Dim dvRow As DataRowView = m_dvPages(nGridRowIndex)
            ' As with field moves, the top page has no row above it. The indexer throws there and
            ' the exception is logged.
            Dim dvRowUp As DataRowView = m_dvPages(nGridRowIndex - 1)

            Dim nPage1 As Integer = CType(dvRow("PageNo"), Integer)
            Dim sPage1 As String = CType(dvRow("PageName"), String)

            Dim nPage2 As Integer = CType(dvRowUp("PageNo"), Integer)
            Dim sPage2 As String = CType(dvRowUp("PageName"), String)

            ' Pages are reordered by exchanging their PageNo values, while each name stays with
            ' its own row.
            grdPages.BeginUpdate()

            dvRow.BeginEdit()
            dvRow("PageNo") = nPage2
            dvRow.EndEdit()

            dvRowUp.BeginEdit()
            dvRowUp("PageNo") = nPage1
            dvRowUp.EndEdit()

            grdPages.EndUpdate()

            ' Now update the dataview used to create the questionnaire files.
            Dim aDtRows1() As DataRow = m_dtQuestionnaire.Select("PageNo = " & nPage1)
            ' Both sets of rows are collected before either is rewritten. If the first set were
            ' changed to nPage2 first, the second Select would catch those rows too and send them
            ' back. For pages 2 and 3, fields on page 2 become page 3 and fields on page 3 become
            ' page 2.
            Dim aDtRows2() As DataRow = m_dtQuestionnaire.Select("PageNo = " & nPage2)

            Dim drTempRow As DataRow
            For Each drTempRow In aDtRows1
                drTempRow("PageNo") = nPage2
            Next
            For Each drTempRow In aDtRows2
                drTempRow("PageNo") = nPage1
            Next

            grdPages.Selected.Rows.Clear()
            ' Selects the row above, where the moved page appears when the pages view is ordered
            ' by PageNo.
            grdPages.Rows(nGridRowIndex - 1).Selected = True

            Me.EnableQuestionnaireButtons()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnPageUp_Click), ex, False)
        End Try

    End Sub

    Private Sub btnPageDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPageDown.Click
        'Move the selected page one place down.
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnPageDown_Click))
        Try
            If grdPages.Selected.Rows.Count = 0 Then Return

            Dim nGridRowIndex As Integer = grdPages.Selected.Rows(0).Index
            Dim dvRow As DataRowView = m_dvPages(nGridRowIndex)
            ' On the last page, index + 1 is past the end, so the indexer throws and the Catch
            ' logs it with nothing changed.
            Dim dvRowDown As DataRowView = m_dvPages(nGridRowIndex + 1)

            Dim nPage1 As Integer = CType(dvRow("PageNo"), Integer)
            Dim sPage1 As String = CType(dvRow("PageName"), String)

            Dim nPage2 As Integer = CType(dvRowDown("PageNo"), Integer)
            Dim sPage2 As String = CType(dvRowDown("PageName"), String)

            grdPages.BeginUpdate()

            dvRow.BeginEdit()
            dvRow("PageNo") = nPage2
            dvRow.EndEdit()

            dvRowDown.BeginEdit()
            dvRowDown("PageNo") = nPage1
            dvRowDown.EndEdit()

            grdPages.EndUpdate()

            ' Now update the dataview used to create the questionnaire files.
            Dim aDtRows1() As DataRow = m_dtQuestionnaire.Select("PageNo = " & nPage1)
            ' Uses the same two-step swap as Page Up: both row sets are collected before either
            ' loop writes.
            Dim aDtRows2() As DataRow = m_dtQuestionnaire.Select("PageNo = " & nPage2)

            Dim drTempRow As DataRow
            For Each drTempRow In aDtRows1
                drTempRow("PageNo") = nPage2
            Next
            For Each drTempRow In aDtRows2
                drTempRow("PageNo") = nPage1
            Next

            grdPages.Selected.Rows.Clear()
            ' The selection follows the page to the row below.
            grdPages.Rows(nGridRowIndex + 1).Selected = True

            Me.EnableQuestionnaireButtons()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnPageDown_Click), ex, False)
        End Try
    End Sub
#End Region

    Private Sub btnFieldProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldProperties.Click
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(btnFieldProperties_Click))
        FieldProperties()
    End Sub

    Private Sub FieldProperties()
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(FieldProperties))
        Try
            ' Edits only the first selected field. With no selection, no dialog opens.
            If grdSelectedFields.Selected.Rows.Count = 0 Then Return

            Dim nIndex As Integer = grdSelectedFields.Selected.Rows(0).Index
            Dim dvRow As DataRowView = m_dvSelectedFields(nIndex)

            Dim sHelpComment As String = ""
            Dim sDropdownValues As String = ""
            Dim nFieldID As Integer = 0
            Dim sFieldName As String = ""

            Dim nReadOnlyFlag As Int16 = 0
            Dim nSpecifyOnlyFlag As Int16 = 0
            Dim nAutoDropFlag As Int16 = 0
            Dim nPickOnlyFlag As Int16 = 0
            Dim nRequiredFlag As Int16 = 0

            ' Each column is read as Object and copied only when its runtime type matches exactly.
            ' DBNull or any other type keeps the default of 0 or "", so a null flag counts as off.
            Dim Field As Object = dvRow("HelpComment")

            If Field.GetType Is GetType(String) Then
                sHelpComment = CType(Field, String)
            End If

            Field = dvRow("ReadOnlyFlag")
            If Field.GetType Is GetType(Int16) Then
                nReadOnlyFlag = CType(Field, Int16)
            End If

            Field = dvRow("SpecifyOnlyFlag")
            If Field.GetType Is GetType(Int16) Then
                nSpecifyOnlyFlag = CType(Field, Int16)
            End If

            Field = dvRow("AutoDropFlag")
            If Field.GetType Is GetType(Int16) Then
                nAutoDropFlag = CType(Field, Int16)
            End If

            Field = dvRow("PickOnlyFlag")
            If Field.GetType Is GetType(Int16) Then
                nPickOnlyFlag = CType(Field, Int16)
            End If

            Field = dvRow("RequiredFlag")
            If Field.GetType Is GetType(Int16) Then
                nRequiredFlag = CType(Field, Int16)
            End If

            Field = dvRow("FieldLabel")
            If Field.GetType Is GetType(String) Then
                sFieldName = CType(Field, String)
            End If

            Field = dvRow("FieldID")
            If Field.GetType Is GetType(Integer) Then
                nFieldID = CType(Field, Integer)
            End If

            ' The flags decide the option in a fixed order: ReadOnly beats SpecifyOnly, which
            ' beats PickOnly. With none set, the field is treated as a drop-down that also accepts
            ' free text.
            Dim eFieldOption As frmQuestionnaireFieldProperties.FieldOptions
            If nReadOnlyFlag <> 0 Then
                eFieldOption = frmQuestionnaireFieldProperties.FieldOptions.ReadOnly
            ElseIf nSpecifyOnlyFlag <> 0 Then
                eFieldOption = frmQuestionnaireFieldProperties.FieldOptions.FreeText
            Else
                If nPickOnlyFlag <> 0 Then
                    eFieldOption = frmQuestionnaireFieldProperties.FieldOptions.DropDownPickOnly
                Else
                    eFieldOption = frmQuestionnaireFieldProperties.FieldOptions.DropDownPickOrFree
                End If

                ' Only the two drop-down options load the stored choices, sorted by their
                ' FieldOrder. A read-only or free-text field opens with an empty list.
                Dim adtRows() As DataRow = m_dtQuestionnaireDropDown.Select("FieldID = " & nFieldID, "FieldOrder")

                Dim drDropDown As DataRow
                For Each drDropDown In adtRows
                    If Not drDropDown.IsNull("FieldValue") Then
                        ' Choices are joined with '#' and end with a trailing separator, for
                        ' example "Yes#No#". Null values are left out.
                        sDropdownValues &= CType(drDropDown("FieldValue"), String) & "#"
                    End If
                Next
            End If

            Dim f As frmQuestionnaireFieldProperties = New frmQuestionnaireFieldProperties

            f.FieldOption = eFieldOption
            f.HelpComment = sHelpComment
            f.Required = (nRequiredFlag <> 0)
            f.DropDownValues = sDropdownValues
            f.Text = "Editing field '" & sFieldName & "'"
            ' Modal and without an owner. Everything below runs only on OK, so Cancel leaves the
            ' row and the choice table untouched.
            f.ShowDialog()

            If f.DialogResult = DialogResult.OK Then
                dvRow.BeginEdit()

                dvRow("HelpComment") = f.HelpComment
                dvRow("RequiredFlag") = f.Required

                ' All four flags are cleared before one is set, so exactly one ends up as 1. Case
                ' Else makes ReadOnly the result for any option not listed.
                nReadOnlyFlag = 0
                nSpecifyOnlyFlag = 0
                nAutoDropFlag = 0
                nPickOnlyFlag = 0
                sDropdownValues = ""

                Select Case f.FieldOption
                    Case frmQuestionnaireFieldProperties.FieldOptions.FreeText
                        nSpecifyOnlyFlag = 1
                    Case frmQuestionnaireFieldProperties.FieldOptions.DropDownPickOnly
                        nPickOnlyFlag = 1
                        ' Only the two drop-down options keep the dialog's value list. Read-only
                        ' and free text end with an empty string, which removes all stored choices
                        ' for the field below.
                        sDropdownValues = f.DropDownValues
                    Case frmQuestionnaireFieldProperties.FieldOptions.DropDownPickOrFree
                        nAutoDropFlag = 1
                        sDropdownValues = f.DropDownValues
                    Case Else
                        nReadOnlyFlag = 1
                End Select

                dvRow("ReadOnlyFlag") = nReadOnlyFlag
                dvRow("SpecifyOnlyFlag") = nSpecifyOnlyFlag
                dvRow("AutoDropFlag") = nAutoDropFlag
                dvRow("PickOnlyFlag") = nPickOnlyFlag

                dvRow.EndEdit()

                ' As well as updating the selected fields datatable we also need to update the drop down values
                ' data table. First we remove all entries for this fieldid and then recreate them (if any).
                Dim acValues() As String = sDropdownValues.Split(New Char() {"#"c})

                ' Walks backwards so removals do not skip rows. All existing choices for the field
                ' are deleted before the new set is written, so an edit replaces the list rather
                ' than merging with it.
                For nIndex = m_dtQuestionnaireDropDown.Rows.Count - 1 To 0 Step -1
                    Dim dr As DataRow = m_dtQuestionnaireDropDown.Rows(nIndex)

                    If dr.IsNull("FieldID") Then Continue For
                    If CType(dr("FieldID"), Integer) = nFieldID Then
                        m_dtQuestionnaireDropDown.Rows.RemoveAt(nIndex)
                    End If
                Next

                ' Orders restart at 1 and count only non-empty pieces. "Yes##No#" splits into
                ' "Yes", "", "No", "", and stores Yes as 1 and No as 2.
                nIndex = 1
                Dim sValue As String
                For Each sValue In acValues
                    If sValue.Length > 0 Then
                        Dim dr As DataRow = m_dtQuestionnaireDropDown.NewRow
                        dr("FieldID") = nFieldID
                        dr("FieldOrder") = nIndex
                        dr("FieldValue") = sValue
                        m_dtQuestionnaireDropDown.Rows.Add(dr)

                        nIndex += 1
                    End If
                Next
            End If
            f.Dispose()

        Catch ex As Exception
            Utils.LogError(NameOf(frmAgentBuilderWizard) & "." & NameOf(FieldProperties), ex, False)
        End Try

    End Sub

    Private Sub grdSelectedFields_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdSelectedFields.DoubleClick
        Trace.WriteLine(NameOf(frmAgentBuilderWizard) & "." & NameOf(grdSelectedFields_DoubleClick))
        ' Double-clicking a field opens the same properties editor as the button.
        Me.FieldProperties()
    End Sub


End Class
