Option Explicit On

Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinTree

''' <summary>
''' Ties the base where-builder to one group: setting GroupID loads that group's saved rows, Load
''' fills the field tree, and OK writes the rows back.
''' </summary>
Public Class frmAddAssetsToGroup

    Const cMyClass As String = "frmGroupPropertiesBuilder."

    ''' <summary>
    ''' Starts True so the first Load fetches the schema; RefreshTree clears it, so later loads
    ''' reuse the tree unless a caller sets it True again.
    ''' </summary>
    Private m_RefreshRequired As Boolean = True

    Private Tree As UltraTree = New Infragistics.Win.UltraWinTree.UltraTree
    Public db As DBAccess
    Private m_GroupID As Integer

    Public WriteOnly Property RefreshRequired() As Boolean
        Set(ByVal value As Boolean)
            m_RefreshRequired = value
        End Set
    End Property


    ''' <summary>
    ''' The setter queries at once, so db must be assigned before GroupID; it replaces dtWhere with
    ''' that group's saved rows.
    ''' </summary>
    Public WriteOnly Property GroupID() As Integer
        Set(ByVal value As Integer)
            Dim sSQL As String
            Me.m_GroupID = value
            ' GroupID is an Integer, so only digits are formatted into the query.
            sSQL = String.Format("SELECT UserGroupProperties.[Field],UserGroupProperties.[Operator],UserGroupProperties.[FieldValue],UserGroupProperties.[Type] FROM UserGroupProperties WHERE UserGroupProperties.[GroupID] = {0}", Me.m_GroupID)
            dtWhere = New DataTable("Where")
            Me.db.FillDataTable(sSQL, dtWhere)
        End Set
    End Property

    Private Sub UpdateUserGroupProperties()
        Dim dr As DataRow
        Dim sField As String
        Dim sValue As String
        Dim sOperator As String
        Dim sSQL As String = ""
        Dim sType As String = ""

        ' Replaces rather than merges: every old row for the group is deleted, then each row in
        ' dtWhere is inserted; an empty table leaves the group with no criteria.
        sSQL = String.Format("DELETE FROM UserGroupProperties WHERE UserGroupProperties.[GroupID] = {0}", Me.m_GroupID)
        Me.db.ExecuteNonQuery(sSQL)

        For Each dr In Me.dtWhere.Rows
            ' CStr throws on a DBNull cell, so each row needs Field, Operator, FieldValue and Type
            ' all filled.
            sField = CStr(dr("Field"))
            sOperator = CStr(dr("Operator"))
            sValue = CStr(dr("FieldValue"))
            sType = CStr(dr("Type"))
            ' Doubling single quotes keeps a value such as O'Brien inside its literal, written as
            ' 'O''Brien'.
            sSQL = String.Format("INSERT INTO UserGroupProperties (GroupID,Field,Operator,FieldValue,Type) VALUES ({0},'{1}','{2}','{3}','{4}')", Me.m_GroupID, sField.Replace("'", "''"), sOperator.Replace("'", "''"), sValue.Replace("'", "''"), sType.Replace("'", "''"))
            Me.db.ExecuteNonQuery(sSQL)
        Next
    End Sub


    Private Sub RefreshTree()
        Try
            If Me.m_RefreshRequired = True Then
                ' Cleared before the schema dialog opens, so a failure inside it does not cause a
                ' retry on the next load.
                Me.m_RefreshRequired = False
                Dim frmLoadDBSchema As New frmLoadDBSchema
                frmLoadDBSchema.IncludeSWPackageAndWin32FoundFiles = True
                frmLoadDBSchema.IncludeWindowsSecurity = False
                frmLoadDBSchema.Tree = Me.Tree
                frmLoadDBSchema.db = Me.db
                frmLoadDBSchema.ShowDialog()

                ' On Cancel this form is closed, yet the help text below is still set.
                Dim bCancelled As Boolean = (frmLoadDBSchema.DialogResult = Windows.Forms.DialogResult.Cancel)
                frmLoadDBSchema.Dispose()
                If bCancelled Then Me.Close()

                Me.StatusBar1.Text = ""
                Me.UltraLabel1.Text = "1. To select the assets to add to a group click Add." & ControlChars.CrLf & "2. Select one or more field names from the list, select an Operator (e.g. LIKE) and a FieldValue." & ControlChars.CrLf & ControlChars.CrLf & _
                    "For example to select all the Dell manufactured computers into the group, in the list you would expand 'Win32 > Win32_ComputerSystem'. Select PC_Manufacturer, then click OK. Select the Operator LIKE, then enter dell into the field value."

            End If
        Catch ex As Exception
            LogError(cMyClass & "RefreshTree", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the base check, then restores the help text; the base result passes through unchanged.
    ''' </summary>
    Protected Overrides Function AllFieldsHaveValues() As Boolean
        Dim Status As Boolean

        Status = MyBase.AllFieldsHaveValues

        Me.StatusBar1.Text = ""
        Me.UltraLabel1.Text = "1. To select the assets to add to a group click Add." & ControlChars.CrLf & "2. Select one or more field names from the list, select an Operator (e.g. LIKE) and a FieldValue." & ControlChars.CrLf & ControlChars.CrLf & _
            "For example to select all the Dell manufactured computers into the group, in the list you would expand 'Win32 > Win32_ComputerSystem'. Select PC_Manufacturer, then click OK. Select the Operator LIKE, then enter dell into the field value."

        Return Status
    End Function


    ''' <summary>
    ''' The tree must be loaded before its nodes are handed to TreeNodes and before the base Load
    ''' runs.
    ''' </summary>
    Protected Overrides Sub frmEasyBuilderWhere_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.RefreshTree()
        Me.TreeNodes = Me.Tree.Nodes
        MyBase.frmEasyBuilderWhere_Load(sender, e)
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Trace.WriteLine("frmGroupPropertiesBuilder.btnOK_Click")

        ' If any row lacks a value, nothing is saved and the dialog stays open. The save is one
        ' transaction: when it fails part way, the group keeps its old rows and the dialog stays
        ' open.
        If Me.AllFieldsHaveValues() Then
            Me.db.BeginTransaction()
            Try
                Me.UpdateUserGroupProperties()
                Me.db.Commit()
            Catch ex As Exception
                Me.db.RollBack()
                LogError(cMyClass & "btnOK_Click", ex, False)
                Exit Sub
            End Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' Hidden rather than closed, so the form object and its DialogResult remain usable
            ' after ShowDialog returns.
            Me.Hide()
        End If
    End Sub

End Class
