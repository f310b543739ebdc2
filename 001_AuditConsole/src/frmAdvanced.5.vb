Option Strict On
Option Explicit On

Imports System.Management
Imports WNet

Partial Public Class frmAdvanced
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Code "

    Private Sub ugdRemoteAuditRegistryKeys_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles ugdRemoteAuditRegistryKeys.AfterCellListCloseUp
        Try
            Trace.WriteLine("frmAdvanced.ugdRemoteAuditRegistryKeys_AfterCellListCloseUp")
            ' Clears row selection once a dropdown closes, leaving only the active cell marked. OK
            ' is then recomputed because the picked value may complete the row.
            ugdRemoteAuditRegistryKeys.Selected.Rows.Clear()
            btnOK.Enabled = AllFieldsHaveValues()
        Catch ex As Exception
            Utils.LogError("frmAdvanced.ugdRemoteAuditRegistryKeys_AfterCellListCloseUp", ex, False)
        End Try
    End Sub

    Private Sub ugdRemoteAuditRegistryKeys_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles ugdRemoteAuditRegistryKeys.AfterSelectChange
        Try
            Trace.WriteLine("frmAdvanced.ugdRemoteAuditRegistryKeys_AfterSelectChange")
            ' Clearing the selection inside the selection-change handler keeps rows from staying
            ' selected, and UpdateAddDelete then runs with an empty selection.
            ugdRemoteAuditRegistryKeys.Selected.Rows.Clear()
            UpdateAddDelete()
        Catch ex As Exception
            Utils.LogError("frmAdvanced.ugdRemoteAuditRegistryKeys_AfterSelectChange", ex, False)
        End Try
    End Sub

    Private Sub ugdRemoteAuditRegistryKeys_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles ugdRemoteAuditRegistryKeys.CellChange
        Try
            Trace.WriteLine("frmAdvanced.ugdRemoteAuditRegistryKeys_CellChange")
            ' Runs on every keystroke in a cell, so OK follows completeness before the cell value
            ' is committed.
            btnOK.Enabled = AllFieldsHaveValues()
        Catch ex As Exception
            Utils.LogError("frmAdvanced.ugdRemoteAuditRegistryKeys_CellChange", ex, False)
        End Try
    End Sub

    Private Sub UltraTabControl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraTabControl1.KeyDown
        Try
            If UltraTabControl1.SelectedTab.Tag IsNot "RemoteAuditRegistryKey" Then
                e.Handled = True
                Exit Sub
            End If
            If e.KeyData = Windows.Forms.Keys.Tab Then
                Trace.WriteLine("frmAdvanced.frmAdvanced_KeyDown Tab ")
                ' A Tab press with no active cell falls through without being marked handled.
                Dim Cell As Infragistics.Win.UltraWinGrid.UltraGridCell = ugdRemoteAuditRegistryKeys.ActiveCell
                If Cell IsNot Nothing Then
                    Dim R As Integer = Cell.Row.Index
                    Dim C As Integer = Cell.Column.Index
                    Trace.WriteLine("frmAdvanced.frmAdvanced_KeyDown R = " & R & " C " & C)
                    ' Walks columns 0 to 2 from left to right, then wraps to column 0 of the next
                    ' row, and from the last row back to row 0. With 3 rows, R=1,C=2 becomes
                    ' R=2,C=0, and R=2,C=2 becomes R=0,C=0.
                    If C < cMaxColumnNum Then
                        C += 1
                    Else
                        C = 0
                        If R < ugdRemoteAuditRegistryKeys.Rows.Count - 1 Then
                            R += 1
                        Else
                            R = 0
                        End If
                    End If
                    ugdRemoteAuditRegistryKeys.ActiveCell = ugdRemoteAuditRegistryKeys.Rows(R).Cells(C)
                    ugdRemoteAuditRegistryKeys.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                    ' After a full wrap to the first cell, focus leaves the grid for the Add
                    ' button, so Tab can move out of the grid.
                    If R = 0 AndAlso C = 0 Then
                        btnAddRemoteRegKey.Focus()
                    End If
                    e.Handled = True
                    btnOK.Enabled = AllFieldsHaveValues()
                End If
            End If
            ' Delete removes only the active row, whatever rows are selected. The key is marked
            ' handled even when there is no active row.
            If e.KeyCode = Keys.Delete Then
                If ugdRemoteAuditRegistryKeys.ActiveRow IsNot Nothing Then
                    ugdRemoteAuditRegistryKeys.ActiveRow.Delete()
                End If
                e.Handled = True
            End If
        Catch ex As Exception
            Utils.LogError("frmAdvanced.frmAdvanced_KeyDown", ex, False)
        End Try
    End Sub

    Private Sub chkCollectRemoteAuditRegistryKeysData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCollectRemoteAuditRegistryKeysData.CheckedChanged
        ' The grid and the Add and Delete buttons all take the same checked state.
        ugdRemoteAuditRegistryKeys.Enabled = chkCollectRemoteAuditRegistryKeysData.Checked
        btnAddRemoteRegKey.Enabled = chkCollectRemoteAuditRegistryKeysData.Checked
        btnDeleteRemoteRegKey.Enabled = chkCollectRemoteAuditRegistryKeysData.Checked
    End Sub

    Private Sub UltraTabControl1_SelectedTabChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangingEventArgs) Handles UltraTabControl1.SelectedTabChanging
        ' A cancelled change leaves m_PreviousTabTag as it was, so every later attempt to leave is
        ' checked again until the rows are completed or deleted.
        If m_PreviousTabTag = "RemoteAuditRegistryKey" And AllFieldsHaveValues() = False Then
            MessageBox.Show("Not all Remote Audit Registry Key rows have been completed." & vbCrLf & vbCrLf & "Please complete the affected rows or delete them before continuing.", "Incomplete Remote Audit Registry Keys", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            e.Cancel = True
        Else
            m_PreviousTabTag = CStr(e.Tab.Tag)
        End If
    End Sub

#End Region

End Class
