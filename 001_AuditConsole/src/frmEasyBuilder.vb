Option Strict On
Option Explicit On 

Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Shared

''' <summary>
''' The form keeps its results in two fields: m_sql, the generated statement, and m_dbWhere, the
''' condition rows. A caller sets db before showing it and reads sql after ShowDialog returns OK.
''' </summary>
Public Class frmEasyBuilder
    Inherits System.Windows.Forms.Form

    Private Const cMyClass = "frmEasyBuilder."
    ''' <summary>
    ''' Must be set before the form loads, because RefreshTree hands it to the schema loader and the
    ''' DateTime branch of btnRunQuery_Click formats dates through it.
    ''' </summary>
    Public db As DBAccess

    ''' <summary>
    ''' Starts True so the first Load fills the tree. RefreshTree clears it before loading, so later
    ''' calls do nothing until a caller sets RefreshRequired again.
    ''' </summary>
    Private m_RefreshRequired As Boolean = True
    ''' <summary>
    ''' Reset to empty at the start of every run and again in the catch, so a failed build leaves an
    ''' empty string here, never a partial statement.
    ''' </summary>
    Private m_sql As String = ""
    ''' <summary>
    ''' One where-dialog instance serves the whole form. btnWhereClause_Click gives it a copy of the
    ''' conditions each time, so a cancelled edit leaves m_dbWhere unchanged.
    ''' </summary>
    Private m_frmEasyBuilderWhere As New frmEasyBuilderWhere
    ''' <summary>
    ''' Read by column position in btnRunQuery_Click: 0 is the Table.Field text, 1 the operator, 2
    ''' the value and 3 an integer Data_Types code. It stays Nothing until the where dialog returns
    ''' OK, and btnClear empties it but removing single list items does not.
    ''' </summary>
    Private m_dbWhere As DataTable

    ''' <summary>
    ''' Write-only, so a caller can force the next RefreshTree to reload the schema tree but cannot
    ''' read the flag.
    ''' </summary>
    Public WriteOnly Property RefreshRequired() As Boolean
        Set(ByVal Value As Boolean)
            m_RefreshRequired = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty unless btnRunQuery_Click finished without an exception, so read it only after the
    ''' dialog returns OK.
    ''' </summary>
    Public ReadOnly Property sql() As String
        Get
            Return m_sql
        End Get
    End Property

    Private Sub frmEasyBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call RefreshTree()
    End Sub
    ''' <summary>
    ''' Delegates filling UltraTree1 to frmLoadDBSchema, which receives the tree control and db and
    ''' runs modally. The flag is cleared before that dialog, so an exception while loading does not
    ''' lead to a reload on the next call.
    ''' </summary>
    Private Sub RefreshTree()

        Dim objfrmLoadDBSchema As frmLoadDBSchema

        Try
            If m_RefreshRequired Then
                m_RefreshRequired = False

                objfrmLoadDBSchema = New frmLoadDBSchema
                objfrmLoadDBSchema.IncludeSWPackageAndWin32FoundFiles = True
                objfrmLoadDBSchema.IncludeWindowsSecurity = False
                objfrmLoadDBSchema.Tree = UltraTree1
                objfrmLoadDBSchema.db = db
                objfrmLoadDBSchema.ShowDialog()

                ' Cancelling the schema load closes this form, but execution still continues to
                ' the status-text lines below.
                Dim schemaResult As DialogResult = objfrmLoadDBSchema.DialogResult
                objfrmLoadDBSchema.Dispose()
                If schemaResult = DialogResult.Cancel Then
                    Me.Close()
                End If
                If lstTableFieldNames.Items.Count = 0 Then
                    StatusBar1.Text = "Select Asset Table / Field(s) required"
                Else
                    StatusBar1.Text = ""
                End If
            End If
        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.RefreshTree", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Add is enabled only for nodes whose Tag is not Nothing, the same test AddTableFieldToList
    ''' applies, so the button never offers a node that method would skip. If ActiveNode is Nothing,
    ''' reading Tag throws and the catch logs it, leaving the button as it was.
    ''' </summary>
    Private Sub UltraTree1_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles UltraTree1.AfterSelect

        Dim UltraTreeNode As UltraTreeNode
        Dim tag As String

        Try
            UltraTreeNode = UltraTree1.ActiveNode
            tag = CStr(UltraTreeNode.Tag)
            If Not tag Is Nothing Then
                btnAdd.Enabled = True
            Else
                btnAdd.Enabled = False
            End If
        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.UltraTree1_AfterSelect", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Double-click skips the button state and calls AddTableFieldToList directly, which repeats
    ''' the Tag test itself.
    ''' </summary>
    Private Sub UltraTree1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree1.DoubleClick
        Call AddTableFieldToList()
    End Sub

    ''' <summary>
    ''' Keeps Remove, Up and Down in step with the selection. With three items and index 2 selected,
    ''' Up is enabled but Down stays off, because 2 is not less than 3 - 1.
    ''' </summary>
    Private Sub lstTableFieldNames_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTableFieldNames.SelectedIndexChanged

        Dim index As Integer

        index = lstTableFieldNames.SelectedIndex
        btnUp.Enabled = False
        btnDown.Enabled = False
        If index = -1 Then
            btnRemove.Enabled = False
        Else
            btnRemove.Enabled = True
            If index > 0 Then
                btnUp.Enabled = True
            End If
            If index < lstTableFieldNames.Items.Count - 1 Then
                btnDown.Enabled = True
            End If
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Call AddTableFieldToList()
    End Sub

    ''' <summary>
    ''' Turns the active node's Tag into a Table.Field entry. A three-part tag such as A.B.C is cut
    ''' to A.B. Any other shape is traced but still added unchanged, so btnRunQuery_Click can later
    ''' meet an entry that does not split into exactly two parts.
    ''' </summary>
    Private Sub AddTableFieldToList()

        Dim UltraTreeNode As UltraTreeNode
        Dim tag As String
        Dim tableDotfield As String

        Try
            UltraTreeNode = UltraTree1.ActiveNode
            tag = CStr(UltraTreeNode.Tag)
            If Not tag Is Nothing Then

                Trace.WriteLine("frmEasyBuilder.AddTableFieldToList Tag '" & tag & "'")
                tableDotfield = tag

                Dim TableAndField As String()
                TableAndField = tableDotfield.Split(CChar("."))
                If TableAndField.Length = 3 Then
                    tableDotfield = TableAndField(0) & "." & TableAndField(1)
                Else
                    Trace.WriteLine("frmEasyBuilder.AddTableFieldToList Tag format error")
                End If

                ' A repeated Table.Field is not added again, so each appears once in the SELECT
                ' list.
                If Not lstTableFieldNames.Items.Contains(tableDotfield) Then
                    lstTableFieldNames.Items.Add(tableDotfield)
                End If

                btnClear.Enabled = True
                btnRunQuery.Enabled = True
                btnWhereClause.Enabled = True

            End If
            ' Add is disabled after every attempt, tagged or not, so the button needs a fresh
            ' selection before it works again. Double-click does not depend on this.
            btnAdd.Enabled = False

        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.AddTableFieldToList", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removing the last item disables Clear, Run query and Where clause but keeps m_dbWhere.
    ''' Stored conditions therefore apply again once fields are added back.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        Dim index As Integer

        index = lstTableFieldNames.SelectedIndex
        If index <> -1 Then
            lstTableFieldNames.Items.RemoveAt(index)
            If lstTableFieldNames.Items.Count = 0 Then
                btnClear.Enabled = False
                btnRunQuery.Enabled = False
                btnWhereClause.Enabled = False
            End If
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        lstTableFieldNames.Items.Clear()
        btnClear.Enabled = False
        btnRunQuery.Enabled = False
        btnWhereClause.Enabled = False
        m_dbWhere = Nothing
    End Sub

    ''' <summary>
    ''' Moves the item up by removing and reinserting it, then reselects it so SelectedIndexChanged
    ''' recomputes the arrow buttons. Removing first keeps index pointing at the selected item.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Dim index As Integer
        Dim value As String

        Try
            index = lstTableFieldNames.SelectedIndex
            If index > 0 Then
                value = CStr(lstTableFieldNames.SelectedItem)
                lstTableFieldNames.Items.RemoveAt(index)
                lstTableFieldNames.Items.Insert(index - 1, value)
                lstTableFieldNames.SelectedIndex = index - 1
            End If
        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.btnUp_Click", ex, False)
        End Try
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Dim index As Integer
        Dim value As String

        Try
            index = lstTableFieldNames.SelectedIndex
            ' The index >= 0 test rejects the no-selection value -1, which would otherwise pass
            ' the upper-bound test.
            If index >= 0 And index < lstTableFieldNames.Items.Count - 1 Then
                value = CStr(lstTableFieldNames.SelectedItem)
                lstTableFieldNames.Items.RemoveAt(index)
                lstTableFieldNames.Items.Insert(index + 1, value)
                lstTableFieldNames.SelectedIndex = index + 1
            End If
        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.btnDown_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the form width between the two group boxes. For a width of 600, halfway is 300:
    ''' GroupBox1 spans 5 to 295, and GroupBox2 starts at 300 with width 290. The list is then 290 -
    ''' 24 - 10 = 256 wide, and the arrows sit at 261.
    ''' </summary>
    Private Sub frmEasyBuilder_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim halfway As Integer

        Try
            ' Width / 2 is a Double and CInt rounds halves to even, so a width of 601 gives 300.
            halfway = CInt(Me.Width / 2)

            GroupBox1.Left = 5
            GroupBox1.Width = halfway - 10

            UltraTree1.Left = 5
            UltraTree1.Width = halfway - 20

            GroupBox2.Left = halfway
            GroupBox2.Width = halfway - 10

            GroupBox2.Top = GroupBox1.Top
            GroupBox2.Height = GroupBox1.Height

            lstTableFieldNames.Left = 5
            lstTableFieldNames.Width = GroupBox2.Width - btnUp.Width - 10
            lstTableFieldNames.Top = UltraTree1.Top
            lstTableFieldNames.Height = UltraTree1.Height + 10

            btnUp.Left = lstTableFieldNames.Width + 5
            btnDown.Left = lstTableFieldNames.Width + 5

        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.frmEasyBuilder_Resize", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds m_sql in three stages: the SELECT list taken straight from the list box, a FROM
    ''' clause joining every table named in the list or in the conditions, then the WHERE
    ''' conditions. col is keyed by upper-cased table name, so Add throws on a repeat and the empty
    ''' catch blocks make it a de-duplicated table set.
    ''' </summary>
    Private Sub btnRunQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunQuery.Click

        Dim TableName As String
        Dim col As Collection

        col = New Collection

        m_sql = ""
        Try
            If lstTableFieldNames.Items.Count > 0 Then

                m_sql = "SELECT Asset.AID as AID, " & vbCrLf
                ' Seeding ASSET under its own key makes Asset fields, in any letter case, fail to
                ' add, so Asset never gets a join of its own. It is removed again before the joins
                ' are built.
                col.Add("ASSET", "ASSET", Nothing, Nothing)
                Dim i As Integer = 0
                For Each itm As String In lstTableFieldNames.Items
                    Dim TableAndFieldName As String()
                    If i <> 0 Then
                        m_sql = m_sql & ", " & vbCrLf
                    End If
                    m_sql = m_sql & "  " & itm
                    TableAndFieldName = itm.Split(CChar("."))
                    Try
                        col.Add(TableAndFieldName(0), TableAndFieldName(0).ToUpper, Nothing, Nothing)
                    Catch ex As Exception
                        'ignore
                    End Try
                    i += 1
                Next

                If Not m_dbWhere Is Nothing Then
                    If m_dbWhere.Rows.Count > 0 Then
                        For Each dbrow As DataRow In m_dbWhere.Rows
                            Dim whereField As String = CStr(dbrow.Item(0))
                            Dim TableAndFieldName As String()
                            TableAndFieldName = whereField.Split(CChar("."))
                            Try
                                col.Add(TableAndFieldName(0), TableAndFieldName(0).ToUpper, Nothing, Nothing)
                            Catch ex As Exception
                                'ignore
                            End Try
                        Next
                    End If
                End If

                m_sql = m_sql & vbCrLf & "FROM "

                ' A count above 1 means at least one table besides Asset. Each further table wraps
                ' the previous clause in parentheses. For T1 then T2 the result is ((Asset LEFT
                ' JOIN T1 ON T1.AID = Asset.AID) LEFT JOIN T2 ON T2.AID = Asset.AID), and every
                ' join is on AID against Asset.
                If col.Count > 1 Then
                    col.Remove("ASSET")

                    Dim fromAssetClause As String = Nothing
                    i = 0
                    ' Iterates the stored values, which keep the table name as first seen, while
                    ' the keys are upper-cased.
                    For Each TableName In col
                        If i = 0 Then
                            fromAssetClause = " (Asset LEFT JOIN " & TableName & " ON " & TableName & ".AID = Asset.AID) " & vbCrLf
                        Else
                            fromAssetClause = "  (" & fromAssetClause & " LEFT JOIN " & TableName & " ON " & TableName & ".AID = Asset.AID)" & vbCrLf

                        End If
                        i += 1
                    Next
                    m_sql = m_sql & fromAssetClause
                Else
                    m_sql = m_sql & "Asset"
                End If

                Dim dbValue As String
                Dim operatorValue As String
                Dim dataText As String
                Dim dataType As DBAccess.Data_Types
                ' Conditions are joined with AND. Rows whose field does not split into exactly two
                ' parts are traced and skipped without advancing i, so the next valid row still
                ' starts with WHERE.
                If Not m_dbWhere Is Nothing Then
                    If m_dbWhere.Rows.Count > 0 Then
                        i = 0
                        For Each dbrow As DataRow In m_dbWhere.Rows
                            dbValue = CStr(dbrow.Item(0))
                            operatorValue = CStr(dbrow.Item(1))
                            ' The value is taken as entered; string values have their single
                            ' quotes doubled below.
                            dataText = CStr(dbrow.Item(2))
                            dataType = CType(CInt(dbrow.Item(3)), DBAccess.Data_Types)
                            Dim TableAndFieldName As String()
                            TableAndFieldName = dbValue.Split(CChar("."))
                            If TableAndFieldName.Length = 2 Then
                                If i = 0 Then
                                    m_sql = m_sql & " WHERE "
                                Else
                                    m_sql = m_sql & vbCrLf & "  AND "
                                End If
                                ' The table and column names are compared case-insensitively. A
                                ' matching value is passed through Utils.EnDeCrypt before it is
                                ' placed in the SQL.
                                If (TableAndFieldName(0).ToUpper() = "SWPACKAGEANDWIN32FOUNDFILES") AndAlso (TableAndFieldName(1).ToUpper = "CRYPACKAGE") Then
                                    dataText = Utils.EnDeCrypt(dataText)
                                End If
                                Select Case dataType
                                    Case DBAccess.Data_Types.typeString
                                        m_sql = m_sql & dbValue & " " & operatorValue & " '"
                                        dataText = dataText.Replace("'", "''")
                                        ' Any operator ending in LIKE, such as NOT LIKE, gets a
                                        ' contains pattern, so the value abc becomes '%abc%'.
                                        If operatorValue.EndsWith("LIKE") Then
                                            m_sql = m_sql & "%" & dataText & "%"
                                        Else
                                            m_sql = m_sql & dataText
                                        End If
                                        m_sql = m_sql & "'"
                                    Case DBAccess.Data_Types.typeDateTime
                                        m_sql = m_sql & dbValue & " " & operatorValue & " "
                                        Dim selDate As DateTime
                                        ' The date is read from the raw cell rather than from
                                        ' dataText, and Utils.SQLDateFormat with db supplies the
                                        ' literal.
                                        selDate = CDate(dbrow.Item(2))
                                        m_sql = m_sql & Utils.SQLDateFormat(db, selDate)
                                    Case DBAccess.Data_Types.typeInt32, DBAccess.Data_Types.typeInt16, DBAccess.Data_Types.typeDecimal
                                        ' Numbers are parsed in the user's culture and written in
                                        ' invariant form. Under a German culture, 1.234,5 becomes
                                        ' 1234.5 in the SQL.
                                        Dim numValue As Decimal = Decimal.Parse(dataText, Globalization.NumberStyles.Number, Globalization.CultureInfo.CurrentCulture)
                                        m_sql = m_sql & dbValue & " " & operatorValue & " " & numValue.ToString(Globalization.CultureInfo.InvariantCulture)
                                    Case Else
                                        Trace.WriteLine("frmEasyBuilder.btnRunQuery_Click Unknown type " & CInt(dataType))
                                End Select
                                i += 1
                            Else
                                Trace.WriteLine("frmEasyBuilder.btnRunQuery_Click TableField error '" & dbValue & "'")
                            End If
                        Next
                    End If
                End If
                Trace.WriteLine("frmEasyBuilder.btnRunQuery_Click sql " & m_sql)
                ' DialogResult is set to OK before Hide so the caller's ShowDialog returns OK. On
                ' any exception m_sql is emptied and the dialog stays open.
                Me.DialogResult = DialogResult.OK
                Me.Hide()
            End If
        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.btnRunQuery_Click", ex, False)
            m_sql = ""
        End Try
    End Sub

    ''' <summary>
    ''' The where dialog receives the whole tree's node collection and a copy of the current
    ''' conditions. Only an OK result replaces m_dbWhere, taking whatever table the dialog then
    ''' holds.
    ''' </summary>
    Private Sub btnWhereClause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWhereClause.Click
        Try

            m_frmEasyBuilderWhere.TreeNodes = UltraTree1.Nodes
            If Not m_dbWhere Is Nothing Then
                m_frmEasyBuilderWhere.dtWhere = m_dbWhere.Copy
            Else
                m_frmEasyBuilderWhere.dtWhere = Nothing
            End If
            If m_frmEasyBuilderWhere.ShowDialog() = DialogResult.OK Then
                m_dbWhere = m_frmEasyBuilderWhere.dtWhere
            End If

        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.btnWhereClause_Click", ex, False)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine("frmEasyBuilder.btnHelp_Click")
        Try
            System.Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            Call Utils.LogError("frmEasyBuilder.btnHelp_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Because KeyPreview is set on the form, F1 reaches this handler even when a child control has
    ''' focus, and it opens the same help file as btnHelp.
    ''' </summary>
    Private Sub frmEasyBuilder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            Try
                System.Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Call Utils.LogError("frmEasyBuilder.frmEasyBuilder_KeyDown", ex, False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each activation widens the form by one pixel. That raises Resize, which reruns the layout in
    ''' frmEasyBuilder_Resize.
    ''' </summary>
    Private Sub frmEasyBuilder_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.Shown
        Me.Width += 1
    End Sub

End Class
