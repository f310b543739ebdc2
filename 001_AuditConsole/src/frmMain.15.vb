Imports System.Configuration.Install
Imports System.Data.Odbc
Imports System.Security.Principal
Imports System.DirectoryServices
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree

Imports CommonRoutines

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form


  Private Sub UltraGrid1_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.AfterRowsDeleted

    Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_AfterRowsDeleted RowEditMode " & m_RowEdit.ToString)

    Try

      ' Deletions are written to the database only in single-row general equipment mode, which is
      ' also the only mode that BeforeRowsDeleted lets a delete through.
      Select Case m_RowEdit
        Case RowEditMode.AddUpdateGenEquipSingleRow

          Dim dtDeleted As DataTable = Nothing

          Try
            ' Returns only the rows marked Deleted, or Nothing when there are none, in which case
            ' the loop is skipped.
            dtDeleted = m_CurrentDS.Tables(0).GetChanges(DataRowState.Deleted)
          Catch ex As Exception
            Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_AfterRowsDeleted Failed to get changes: " & ex.Message)
          End Try

          Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_AfterRowsDeleted Delete each row required")

          If Not dtDeleted Is Nothing Then
            Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_AfterRowsDeleted Number of rows to delete " & dtDeleted.Rows.Count)


            For Each r As DataRow In dtDeleted.Rows
              Dim aid As Integer = -1
              Try
                ' A deleted row's current values can no longer be read, so the key must come from
                ' the Original version.
                aid = r.Item("AID", DataRowVersion.Original)
                Dim sql As String = "DELETE FROM GeneralEqpt WHERE aid = " & aid
                Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_AfterRowsDeleted " & sql)
                ' The GeneralEqpt row for this aid is removed before the Asset row with the same
                ' aid.
                m_db.ExecuteNonQuery(sql)
                sql = "DELETE FROM Asset WHERE aid = " & aid
                m_db.ExecuteNonQuery(sql)
              Catch ex As Exception
                ' A failure on one row is logged, the row is restored in the DataSet, and the loop
                ' moves on to the next row.
                Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_AfterRowsDeleted Err " & ex.Message)
                For Each cr As DataRow In m_CurrentDS.Tables(0).Rows
                  If cr.RowState = DataRowState.Deleted AndAlso cr("AID", DataRowVersion.Original).Equals(r("AID", DataRowVersion.Original)) Then
                    cr.RejectChanges()
                    Exit For
                  End If
                Next
              End Try
            Next

          End If

          ' Removes the deleted rows from the DataSet for good, except those restored above after a
          ' failed database delete, so a later GetChanges will not report them again.
          m_CurrentDS.AcceptChanges()

          ' Rebuild the 'General Equipment' node
          BuildGeneralEquipmentNode()
      End Select

    Catch ex As Exception
      LogError("frmMain.UltraGrid1_AfterRowsDeleted", ex, False)
    End Try
  End Sub


  Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate

    Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_BeforeCellActivate RowEditMode " & m_RowEdit.ToString)

    Try

      Select Case m_RowEdit
        ' In these update modes column 0 cannot be activated. Focus moves to column 1 of the same
        ' top-level row, and editing starts there at once.
        Case RowEditMode.UpdateGenEquipMultiRow, RowEditMode.UpdateUserDefined, RowEditMode.UpdateAdmin
          If e.Cell.Column.Index = 0 Then
            e.Cancel = True
            UltraGrid1.ActiveCell = UltraGrid1.Rows(e.Cell.Row.Index).Cells(1)
            UltraGrid1.PerformAction(UltraGridAction.EnterEditMode)
          End If

      End Select


    Catch ex As Exception
      LogError("frmMain.UltraGrid1_BeforeCellActivate", ex, False)
    End Try
  End Sub

  Private Sub UltraGrid1_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles UltraGrid1.BeforeRowsDeleted

    Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_BeforeRowsDeleted RowEditMode " & m_RowEdit.ToString)

    Try
      ' Only single-row general equipment mode allows a delete. The Return skips the cancel below,
      ' so every other mode cancels the deletion before any row is removed.
      Select Case m_RowEdit
        Case RowEditMode.AddUpdateGenEquipSingleRow
          e.Cancel = False
          Return
      End Select

      e.Cancel = True

    Catch ex As Exception
      LogError("frmMain.UltraGrid1_BeforeRowsDeleted", ex, False)
    End Try

  End Sub

#Region "Node Activation"

  ''' <summary>
  ''' Selects and scrolls to the tree node for AssetName and returns True when it is found. It
  ''' returns False for an empty name, for a name with no match, or when an exception is thrown,
  ''' because the result is set to False before anything else.
  ''' </summary>
  Private Function GoToAssetNode(ByVal AssetName As String) As Boolean

    Diagnostics.Trace.WriteLine("frmMain.GoToNode AssetName '" & AssetName & "'")

    Try
      GoToAssetNode = False

      If AssetName.Length = 0 Then Exit Function

      Dim subName As String = Nothing
      Dim maintName As String = Nothing

      Dim first As Integer = AssetName.IndexOf("\")
      Dim last As Integer = AssetName.LastIndexOf("\")

      ' A name with exactly one backslash is split into two parts, e.g. "SRV01\db" gives maintName
      ' "SRV01" and subName "DB". With no backslash or with several, as in "A\B\C" where first=1
      ' and last=3, both stay Nothing and the whole string is matched.
      If first >= 0 AndAlso first = last Then
        subName = AssetName.Substring(first + 1).ToUpper
        maintName = AssetName.Substring(0, first).ToUpper
      End If

      For Each nMainTreeNode As UltraTreeNode In nNodeComp.Nodes.All

        For Each treeNode As UltraTreeNode In nMainTreeNode.Nodes.All

          ' Whole-name lookups compare text exactly, case included, against each second-level
          ' node.
          If maintName Is Nothing Then
            If treeNode.Text = AssetName Then
              UltraTree1.ActiveNode = treeNode
              UltraTree1.ActiveNode.Selected = True
              UltraTree1.ActiveNode.BringIntoView()
              GoToAssetNode = True
              Exit Function
            End If
          Else
            ' Split lookups ignore case. The second-level node must match the part before the
            ' backslash, and one of its children must match the part after it.
            If maintName = treeNode.Text.ToUpper Then
              For Each matchNode As UltraTreeNode In treeNode.Nodes.All
                If matchNode.Text.ToUpper = subName Then
                  UltraTree1.ActiveNode = matchNode
                  UltraTree1.ActiveNode.Selected = True
                  UltraTree1.ActiveNode.BringIntoView()
                  GoToAssetNode = True
                  Exit Function
                End If
              Next

            End If
          End If

        Next

      Next


      ' Reached only when no node matched, so the function still returns False.
      Diagnostics.Trace.WriteLine("frmMain.GoToNode Failed to find '" & AssetName & "'")

    Catch ex As Exception
      LogError("frmMain.GoToNode", ex, False)
    End Try

  End Function


#End Region

  Private Sub UltraGrid1_AfterRowInsert(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles UltraGrid1.AfterRowInsert

    Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_AfterRowInsert")

    Try

      ' The event row is not passed on. UpdateGeneralEquipment processes every pending change in
      ' Tables(0).
      Select Case m_RowEdit
        Case RowEditMode.AddUpdateGenEquipSingleRow
          UpdateGeneralEquipment()
      End Select

    Catch ex As Exception
      LogError("frmMain.UltraGrid1_AfterRowInsert", ex, False)
    End Try

  End Sub

  Private Sub UltraGrid1_AfterRowUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles UltraGrid1.AfterRowUpdate

    Diagnostics.Trace.WriteLine("frmMain.UltraGrid1_AfterRowUpdate")

    Try

      Select Case m_RowEdit
        Case RowEditMode.AddUpdateGenEquipSingleRow
          ' Shares the same save path as inserts. Whichever event fires, all pending modified and
          ' added rows are written together.
          UpdateGeneralEquipment()
      End Select

    Catch ex As Exception
      LogError("frmMain.UltraGrid1_AfterRowUpdate", ex, False)
    End Try

  End Sub

  ''' <summary>
  ''' Writes pending grid changes to the database in two passes, first updating Modified rows and
  ''' then inserting Added rows, and keeps the nNodeGen children in step. Any exception not handled
  ''' inside falls through to the outer catch, where LogError is called and all uncommitted DataSet
  ''' changes are rejected; SQL already executed is not undone.
  ''' </summary>
  Private Sub UpdateGeneralEquipment()

    Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment")

    Try

      Dim dt As DataTable = Nothing
      Dim CompHash As New Hashtable
      ' Set only when at least one Modified or Added row exists, so AcceptChanges runs only after
      ' real work.
      Dim bContentsChanged As Boolean = False

      Dim scanID As String
      Dim aid As Integer

      Try
        dt = m_CurrentDS.Tables(0).GetChanges(DataRowState.Modified)
      Catch ex As Exception
        Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment Failed to get changes: " & ex.Message)
      End Try

      Dim sql As String

      If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

        Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment Modified " & dt.Rows.Count)

        bContentsChanged = True

        For Each dr As DataRow In dt.Rows

          If dr.IsNull("AssetID") Then
            scanID = ""
          Else
            scanID = dr("AssetID")
          End If

          ' A modified row with no AID has no Asset row to update. It is skipped below, though its
          ' change is still accepted at the end with the rest.
          If dr.IsNull("AID") Then
            aid = -1
          Else
            aid = dr("AID")
          End If

          Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment UPDATE '" & scanID & "'")

          If aid <> -1 Then

            ' Each value has its single quotes doubled so it can sit inside a quoted SQL literal,
            ' e.g. O'Brien becomes O''Brien.
            Dim GEField01 As String = GetRowString(dr, "GEField01").Replace("'", "''")
            Dim GEField02 As String = GetRowString(dr, "GEField02").Replace("'", "''")
            Dim GEField03 As String = GetRowString(dr, "GEField03").Replace("'", "''")
            Dim GEField04 As String = GetRowString(dr, "GEField04").Replace("'", "''")
            Dim GEField05 As String = GetRowString(dr, "GEField05").Replace("'", "''")
            Dim GEField06 As String = GetRowString(dr, "GEField06").Replace("'", "''")
            Dim GEField07 As String = GetRowString(dr, "GEField07").Replace("'", "''")
            Dim GEField08 As String = GetRowString(dr, "GEField08").Replace("'", "''")
            Dim GEField09 As String = GetRowString(dr, "GEField09").Replace("'", "''")
            Dim GEField010 As String = GetRowString(dr, "GEField10").Replace("'", "''")
            Dim GEField011 As String = GetRowString(dr, "GEField11").Replace("'", "''")
            Dim GEField012 As String = GetRowString(dr, "GEField12").Replace("'", "''")
            Dim GEField013 As String = GetRowString(dr, "GEField13").Replace("'", "''")
            Dim GEField014 As String = GetRowString(dr, "GEField14").Replace("'", "''")
            Dim GEField015 As String = GetRowString(dr, "GEField15").Replace("'", "''")

            sql = "UPDATE Asset SET AssetID = '" & scanID.Replace("'", "''") & "' WHERE AID = " & aid
            Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment sql-> " & sql)

            Try
              m_db.ExecuteNonQuery(sql)

              sql = "SELECT RowID FROM GeneralEqpt WHERE AID=" & aid
              ' When the lookup gives Nothing, a bare GeneralEqpt row with this AID is inserted
              ' first, so the UPDATE below has a row to change.
              Dim res = m_db.ExecuteScalar(sql)
              If res Is Nothing Then
                m_db.ExecuteNonQuery("INSERT INTO GeneralEqpt(AID) VALUES(" & aid & ")")
              End If

              sql = "UPDATE GeneralEqpt SET GEField01 = '" & GEField01 & "', GEField02 = '" & GEField02 & "', GEField03 = '" & GEField03 & "', GEField04 = '" & GEField04 & "', " & _
                    "GEField05 = '" & GEField05 & "', GEField06 = '" & GEField06 & "', GEField07 = '" & GEField07 & "', GEField08 = '" & GEField08 & "', " & _
                    "GEField09 = '" & GEField09 & "', GEField10 = '" & GEField010 & "', GEField11 = '" & GEField011 & "', GEField12 = '" & GEField012 & "', " & _
                    "GEField13 = '" & GEField013 & "', GEField14 = '" & GEField014 & "', GEField15 = '" & GEField015 & "' " & _
                    "WHERE AID = " & aid
              Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment sql-> " & sql)
              m_db.ExecuteNonQuery(sql)

              For Each nGenTreeNode As UltraTreeNode In nNodeGen.Nodes
                ' Tags have the form "G" plus the AID, so Substring(1) gives the number, e.g.
                ' "G42" gives 42; the matching node takes the new AssetID as its text.
                Dim nAid As Integer = Integer.Parse(CStr(nGenTreeNode.Tag).Substring(1))
                If aid = nAid Then
                  nGenTreeNode.Text = scanID
                  Exit For
                End If
              Next

            Catch ex As OleDb.OleDbException
              ' Any OleDb error from this row's statements is shown to the user as a duplicate
              ' AssetID, the row's edit is undone in the DataSet, and the loop goes on with the next
              ' modified row.
              For Each cr As DataRow In m_CurrentDS.Tables(0).Rows
                If cr.RowState = DataRowState.Modified AndAlso Not cr.IsNull("AID") AndAlso CInt(cr("AID")) = aid Then
                  cr.RejectChanges()
                  Exit For
                End If
              Next
              Dim oFrmShowMessage As New frmShowMessage
              Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment Exception")
              oFrmShowMessage.Text = "AuditConsole"
              oFrmShowMessage.Message = "Duplicate AssetID"
              oFrmShowMessage.ShowDialog(Me)
            Catch ex As Exception
              Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment Err " & ex.Message)
              ' Other errors are rethrown to the outer handler, which stops processing and rejects
              ' all pending changes.
              Throw
            End Try

          Else
            Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment AID = -1 !!!")
          End If

        Next

      Else
        Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment No changes")
      End If



      Try
        dt = m_CurrentDS.Tables(0).GetChanges(DataRowState.Added)
      Catch ex As Exception
        Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment Failed to get changes: " & ex.Message)
      End Try


      If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

        Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment Added " & dt.Rows.Count)

        bContentsChanged = True

        For Each ai As DataRow In dt.Rows

          ' New rows have no AID yet; the Asset insert creates one, which is read back just after.
          scanID = ai("AssetID")

          Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment INSERT '" & scanID & "'")

          sql = "INSERT INTO Asset (AssetID, AssetType) VALUES ('" & scanID.Replace("'", "''") & "', 'GenEqpt')"
          Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment sql-> " & sql)
          m_db.ExecuteNonQuery(sql)

          ' The new AID is found by AssetID together with the 'GenEqpt' type, so this pair must
          ' pick out the row just inserted.
          sql = "SELECT AID FROM Asset WHERE AssetID = '" & scanID.Replace("'", "''") & "' AND AssetType = 'GenEqpt'"
          aid = m_db.ExecuteScalar(sql)

          Dim GEField01 As String = GetRowString(ai, "GEField01").Replace("'", "''")
          Dim GEField02 As String = GetRowString(ai, "GEField02").Replace("'", "''")
          Dim GEField03 As String = GetRowString(ai, "GEField03").Replace("'", "''")
          Dim GEField04 As String = GetRowString(ai, "GEField04").Replace("'", "''")
          Dim GEField05 As String = GetRowString(ai, "GEField05").Replace("'", "''")
          Dim GEField06 As String = GetRowString(ai, "GEField06").Replace("'", "''")
          Dim GEField07 As String = GetRowString(ai, "GEField07").Replace("'", "''")
          Dim GEField08 As String = GetRowString(ai, "GEField08").Replace("'", "''")
          Dim GEField09 As String = GetRowString(ai, "GEField09").Replace("'", "''")
          Dim GEField010 As String = GetRowString(ai, "GEField10").Replace("'", "''")
          Dim GEField011 As String = GetRowString(ai, "GEField11").Replace("'", "''")
          Dim GEField012 As String = GetRowString(ai, "GEField12").Replace("'", "''")
          Dim GEField013 As String = GetRowString(ai, "GEField13").Replace("'", "''")
          Dim GEField014 As String = GetRowString(ai, "GEField14").Replace("'", "''")
          Dim GEField015 As String = GetRowString(ai, "GEField15").Replace("'", "''")


          sql = "INSERT INTO GeneralEqpt(AID, GEField01, GEField02, GEField03, GEField04, GEField05, GEField06, GEField07, GEField08, GEField09, " & _
                "GEField10, GEField11, GEField12, GEField13, GEField14, GEField15) VALUES (" & aid & ", '" & _
                GEField01 & "', '" & GEField02 & "', '" & GEField03 & "', '" & GEField04 & "', '" & _
                GEField05 & "', '" & GEField06 & "', '" & GEField07 & "', '" & GEField08 & "', '" & _
                GEField09 & "', '" & GEField010 & "', '" & GEField011 & "', '" & GEField012 & "', '" & _
                GEField013 & "', '" & GEField014 & "', '" & GEField015 & "')"

          Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment sql-> " & sql)
          m_db.ExecuteNonQuery(sql)

          ' Add the asset node to the tree.
          Dim nAssetNode As UltraTreeNode = nNodeGen.Nodes.Add("g." & nNodeGen.Nodes.Count, scanID)
          nAssetNode.Tag = "G" & aid


          ' Records AssetID to AID so the new key can be written into the DataSet row after the
          ' changes are accepted. An AssetID added twice in one batch makes Hashtable.Add throw,
          ' and the outer handler then runs.
          CompHash.Add(scanID, aid)

        Next

      Else
        Diagnostics.Trace.WriteLine("frmMain.UpdateGeneralEquipment No rows to add")
      End If


      If bContentsChanged Then

        ' Commits all rows to Unchanged, so the AID assignments below are the only changes left
        ' pending.
        m_CurrentDS.AcceptChanges()

        Dim AssetIdEnum As IDictionaryEnumerator = CompHash.GetEnumerator


        While (AssetIdEnum.MoveNext)
          scanID = AssetIdEnum.Key
          aid = AssetIdEnum.Value

          ' Go back and attach the 'aid' values created above
          For Each si As DataRow In m_CurrentDS.Tables(0).Rows
            ' Column 1 is compared as the AssetID and column 0 is set as the AID, so the table's
            ' first two columns must keep that order. The first row with a matching AssetID is the
            ' one updated.
            If CStr(si(1)) = scanID Then
              si(0) = aid
              ' Done with this one, break out of loop
              Exit For
            End If
          Next
        End While

        ' Commits the AID assignments so the next AfterRowUpdate does not see these rows as
        ' Modified and send them through the UPDATE pass again.
        m_CurrentDS.AcceptChanges()

      End If

    Catch ex As Exception
      LogError("frmMain.UpdateGeneralEquipment", ex, False)
      ' Undoes every pending change in the DataSet, including rows whose SQL had already been
      ' executed before the failure.
      m_CurrentDS.RejectChanges()
    End Try

  End Sub

End Class
