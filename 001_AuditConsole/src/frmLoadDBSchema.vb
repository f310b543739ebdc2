Option Strict On
Option Explicit On 

Imports System.Windows.Forms
Imports System.Threading

Partial Public Class frmLoadDBSchema

    ''' <summary>
    ''' Prefix for every trace and error message, so each log line names this form and then the
    ''' method.
    ''' </summary>
    Private Const cMyClass As String = "frmLoadDBSchema."

    ' Note - table count would have to be kept up to date. This is only for progress bar
    Private Const cMaxSchemaCount As Integer = 840
    ''' <summary>
    ''' Must be set by the caller before the form loads. It is cleared and refilled with one root
    ''' node per asset type, one child per table under it, and one grandchild per field under that.
    ''' </summary>
    Public Tree As Infragistics.Win.UltraWinTree.UltraTree
    ''' <summary>
    ''' Must be set before the form loads. It runs the asset type and table queries, and it supplies
    ''' each table's field list.
    ''' </summary>
    Public db As DBAccess
    ''' <summary>
    ''' The worker thread that builds the tree. It is started once, from the Load handler.
    ''' </summary>
    Private m_BuildTread As Thread
    ''' <summary>
    ''' Number of progress steps counted so far: one per asset type and one per schema row. It
    ''' starts at zero with the form and stops at cMaxSchemaCount.
    ''' </summary>
    Private m_Count As Integer
    ''' <summary>
    ''' When false, AddNode skips any table whose name is Win32FileMatch, in any letter case.
    ''' </summary>
    Private m_IncludeWin32FileMatch As Boolean = False
    ''' <summary>
    ''' When true, the win32 asset type gets an extra SWPackageAndWin32FoundFiles table node after
    ''' its real tables.
    ''' </summary>
    Private m_IncludeSWPackageAndWin32FoundFiles As Boolean = False
    ''' <summary>
    ''' When true, Win32_WindowsSecurity stays in the table query. When false, the query leaves it
    ''' out.
    ''' </summary>
    Private m_IncludeWindowsSecurity As Boolean = True
    ''' <summary>
    ''' Set by Cancel; the worker thread stops adding nodes once it is true.
    ''' </summary>
    Private m_Cancelled As Boolean = False

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    ' Include Win32 FileMatch table
    ' Default false
    Public Property IncludeWin32FileMatch() As Boolean
        Get
            Return m_IncludeWin32FileMatch
        End Get
        Set(ByVal Value As Boolean)
            m_IncludeWin32FileMatch = Value
        End Set
    End Property

    ' Create a special Win32Package file match node.  Win32Package.AllFiles AS FullPath
    ' Create a special Win32 file match node. Win32File.AllFilesFoundFromPackage AS FullPath and Win32File.ScriptFileFound AS SWFullPath
    ' Default false
    Public Property IncludeSWPackageAndWin32FoundFiles() As Boolean
        Get
            Return m_IncludeSWPackageAndWin32FoundFiles
        End Get
        Set(ByVal Value As Boolean)
            m_IncludeSWPackageAndWin32FoundFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' Whether Win32_WindowsSecurity appears under its asset type; the default is true. The worker
    ''' thread reads it, so set it before the form loads.
    ''' </summary>
    Public Property IncludeWindowsSecurity() As Boolean
        Get
            Return m_IncludeWindowsSecurity
        End Get
        Set(ByVal Value As Boolean)
            m_IncludeWindowsSecurity = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks both inputs, sizes the progress bar and then hands the work to a background thread,
    ''' so the dialog keeps responding and Cancel can be clicked. A missing db or Tree, or an error
    ''' while starting, closes the dialog with Abort.
    ''' </summary>
    Private Sub frmLoadDBSchema_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine(cMyClass & "frmLoadDBSchema_Load")

        Try
            If db Is Nothing Then
                Trace.WriteLine(cMyClass & "frmLoadDBSchema_Load db not set")

                DialogResult = DialogResult.Abort
                Me.Hide()
                Exit Sub
            End If

            If Tree Is Nothing Then
                Trace.WriteLine(cMyClass & "frmLoadDBSchema_Load Tree not set")

                DialogResult = DialogResult.Abort
                Me.Hide()
                Exit Sub
            End If

            ' IncProgress stops counting at this same value, so the counter never passes the bar's
            ' maximum.
            ProgressBar1.Maximum = cMaxSchemaCount

            ' Run the schema fetch in a background thread.
            m_BuildTread = New Thread(AddressOf CreateSchemaTreeThread)
            m_BuildTread.Name = "Refresh Easy Builder"
            m_BuildTread.Priority = ThreadPriority.BelowNormal
            m_BuildTread.IsBackground = True
            m_BuildTread.Start()

        Catch ex As Exception
            Utils.LogError(cMyClass & "frmLoadDBSchema_Load", ex)

            DialogResult = DialogResult.Abort
            Me.Hide()
        End Try

    End Sub

    ''' <summary>
    ''' Adds one to the shared counter and pushes it to the bar. Once the count reaches
    ''' cMaxSchemaCount, later calls do nothing and the bar stays full. For example, 3 asset types
    ''' with 100 schema rows each give 303 steps.
    ''' </summary>
    Private Sub IncProgress()
        Try
            If m_Count < cMaxSchemaCount Then
                m_Count = m_Count + 1
                UpdateProgress(m_Count)
            End If
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "IncProgress Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the distinct asset types in alphabetical order and adds one root node per type, keyed
    ''' by its index ("0", "1", ...). It fills each root through AddNode and then closes the dialog
    ''' with OK. If anything throws, the error is logged and the dialog closes with Abort.
    ''' </summary>
    Private Sub CreateSchemaTreeThread()

        Dim Category As String
        Dim dr As DataRow
        Dim dt As New DataTable
        Dim i As Integer
        Dim RootNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim SQL As String
        Try


            Trace.WriteLine(cMyClass & "CreateSchemaTreeThread Start")

            If Tree.InvokeRequired Then
                Tree.Invoke(New MethodInvoker(AddressOf Tree.Nodes.Clear))
            Else
                Tree.Nodes.Clear()
            End If

            SQL = "SELECT DISTINCT AssetType FROM ctlAssetTableMap ORDER BY AssetType"

            db.FillDataTable(SQL, dt)

            ' Create parent nodes for each type
            i = 0
            ' The root index i starts each key path; child keys append ".n", so each key holds its
            ' whole position, such as "1.3.0".
            For Each dr In dt.Rows
                If m_Cancelled Then Exit For

                Category = CStr(dr(0))

                RootNode = AddTreeNode(Tree.Nodes, CStr(i), Category)

                AddNode(RootNode, Category)

                i = i + 1
            Next

            HideMe(Windows.Forms.DialogResult.OK)

        Catch ex As Exception
            Utils.LogError(cMyClass & "CreateSchemaTreeThread", ex)
            HideMe(Windows.Forms.DialogResult.Abort)
        End Try

        Trace.WriteLine(cMyClass & "CreateSchemaTreeThread Complete")
    End Sub

    ' Move progress bar UI update to main window thread
    Private Sub UpdateProgress(ByVal Value As Integer)
        Try
            If ProgressBar1.InvokeRequired Then
                Dim d As New UpdateProgress_Delegate(AddressOf UpdateProgress)

                ProgressBar1.Invoke(d, New Object() {Value})
            Else
                ProgressBar1.Value = Value
            End If
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "UpdateProgress Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Matches the UpdateProgress signature so the method can be passed to Invoke.
    ''' </summary>
    Private Delegate Sub UpdateProgress_Delegate(ByVal Value As Integer)

    ' Move UI update to main window thread
    Private Sub HideMe(ByVal Result As System.Windows.Forms.DialogResult)
        Try
            If Me.InvokeRequired Then
                Dim d As New HideMe_Delegate(AddressOf HideMe)

                Me.Invoke(d, New Object() {Result})
            Else
                Me.DialogResult = Result
                Me.Hide()
            End If
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "HideMe Err " & ex.Message)
        End Try
    End Sub

    Private Delegate Sub HideMe_Delegate(ByVal Result As System.Windows.Forms.DialogResult)

    Private Delegate Function AddTreeNode_Delegate(ByVal Nodes As Infragistics.Win.UltraWinTree.TreeNodesCollection, ByVal Key As String, ByVal Text As String) As Infragistics.Win.UltraWinTree.UltraTreeNode

    ' Move tree node creation to the tree's window thread
    Private Function AddTreeNode(ByVal Nodes As Infragistics.Win.UltraWinTree.TreeNodesCollection, ByVal Key As String, ByVal Text As String) As Infragistics.Win.UltraWinTree.UltraTreeNode
        If Tree.InvokeRequired Then
            Return CType(Tree.Invoke(New AddTreeNode_Delegate(AddressOf AddTreeNode), New Object() {Nodes, Key, Text}), Infragistics.Win.UltraWinTree.UltraTreeNode)
        End If
        Return Nodes.Add(Key, Text)
    End Function

    ''' <summary>
    ''' Counts one progress step for the asset type and queries its tables sorted by name. It adds a
    ''' child per table, keyed by the parent key plus the table's index, and fills each table's
    ''' fields through AddFieldNames. Single quotes in the asset type are doubled so the SQL string
    ''' literal stays intact.
    ''' </summary>
    Private Sub AddNode(ByRef node As Infragistics.Win.UltraWinTree.UltraTreeNode, ByRef Category As String)

        Dim dr As DataRow
        Dim dt As New DataTable
        Dim i As Integer
        Dim SQL As String
        Dim TableName As String
        Dim TableNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        Try
            IncProgress()

            ' Select tables matching the asset type.
            ' If fetching the report definition fields then we are only interested in tables matching the category.
            ' Otherwise pick up all tables whos parent is the same as the category
            If m_IncludeWindowsSecurity Then
                ' v7.4.1 Needed to add this as there is no group assigned to the parent catagory. There is only a Windows for the nodes.
                SQL = "SELECT TableName FROM ctlAssetTableMap WHERE AssetType = '" & Category.Replace("'", "''") & "' ORDER BY TableName"
            Else
                SQL = "SELECT TableName FROM ctlAssetTableMap WHERE AssetType = '" & Category.Replace("'", "''") & "' AND TableName <> 'Win32_WindowsSecurity'ORDER BY TableName"
            End If
            db.FillDataTable(SQL, dt)

            i = 0
            For Each dr In dt.Rows
                If m_Cancelled Then Exit For

                TableName = CStr(dr(0))

                ' i advances for every row, even a skipped Win32FileMatch, so table keys can have
                ' gaps, such as "2.0" then "2.2".
                If m_IncludeWin32FileMatch Then
                    TableNode = AddTreeNode(node.Nodes, (node.Key & "." & CStr(i)), TableName)

                    AddFieldNames(TableNode, TableName)
                Else
                    If Not TableName.ToUpper = "WIN32FILEMATCH" Then
                        TableNode = AddTreeNode(node.Nodes, (node.Key & "." & CStr(i)), TableName)

                        AddFieldNames(TableNode, TableName)
                    End If
                End If

                i = i + 1

            Next

            ' Create a special Win32Package file match node.  Win32Package.AllFiles AS FullPath
            ' Create a special Win32 file match node. Win32File.AllFilesFoundFromPackage AS FullPath and Win32File.ScriptFileFound AS SWFullPath
            If m_IncludeSWPackageAndWin32FoundFiles Then
                ' Compared in lower case. The extra node takes the index after the last table row,
                ' so 5 rows give the key "n.5".
                If Category.ToLower = "win32" Then

                    TableName = "SWPackageAndWin32FoundFiles"

                    TableNode = AddTreeNode(node.Nodes, (node.Key & "." & CStr(i)), TableName)

                    AddFieldNames(TableNode, TableName)

                End If
            End If

        Catch ex As Exception
            Utils.LogError(cMyClass & "AddNode", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the table's schema into dt, where column 0 holds the field name and column 1 the field
    ''' size. It counts one progress step per row, suppressed fields included.
    ''' </summary>
    Private Sub AddFieldNames(ByRef node As Infragistics.Win.UltraWinTree.UltraTreeNode, ByRef TableName As String)

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim FieldName As String
        Dim FieldSize As Integer
        Dim i As Integer
        Dim FieldNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        Try

            db.TableSchema(TableName, dt)

            i = 0
            For Each dr In dt.Rows
                If m_Cancelled Then Exit For
                IncProgress()

                FieldName = CStr(dr(0))
                FieldSize = CInt(dr(1))

                ' For now suppress the AId field in reports
                ' Later determine if user is allowed to add it to report
                If FieldName.ToUpper <> "AID" And _
                    FieldName.ToUpper <> "ROWID" Then

                    ' AId and RowId are dropped in any letter case. i advances only for added
                    ' fields, so field keys stay consecutive. For example, table Win32Disk with
                    ' field Size of size 8 gets the Tag "Win32Disk.[Size].8".
                    FieldNode = AddTreeNode(node.Nodes, (node.Key & "." & CStr(i)), FieldName)
                    ' AssetTables.AssetTypeTable and AssetTypeField form the key to the report definition profile
                    ' This is a full table name and field size
                    FieldNode.Tag = TableName & ".[" & FieldName & "]." & CStr(FieldSize)

                    i = i + 1
                End If
            Next

        Catch ex As Exception
            Utils.LogError(cMyClass & "AddFieldNames", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the result to Cancel and hides the form, and tells the build thread to stop adding nodes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")

        m_Cancelled = True

        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The form has KeyPreview set, so F1 reaches this handler whichever control has focus. Errors
    ''' while opening help are logged, not raised.
    ''' </summary>
    Private Sub frmLoadDBSchema_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Utils.LogError(cMyClass & "frmLoadDBSchema_KeyDown", ex)
            End Try
        End If
    End Sub

End Class
