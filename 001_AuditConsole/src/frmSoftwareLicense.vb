Option Strict On
Option Explicit On 

Imports System.Threading
Imports System.Data.OleDb

''' <summary>
''' Collects a software licence's fields and a list of associated items, then writes one
''' LicenseMapper row plus one LicenseMapperDetails row per association. On Load it fills the
''' licence-type list, builds the in-memory association table bound to the grid, seeds it from
''' ReferingTreeNode, loads the stored record in Modify mode, and starts a background thread that
''' builds the selection tree from MainTree and the Assets table. Tree node tags hold a one-letter
''' kind followed by a value, either as a string or as the first item of an ArrayList. AfterSelect
''' reads that kind to enable Add, and AddToMapperDetails turns it into a grid row. UpDateStatusBar
''' enables OK only once vendor, name, serial number and at least one association are present, and
''' callers must set db (and normally MainTree, Assets, EditMode and LicID) before the form loads.
''' </summary>
Public Class frmSoftwareLicense
    ''' <summary>
    ''' Prefix for every Trace and LogError message, so each log line names this class and the
    ''' method that wrote it.
    ''' </summary>
    Private Const cMyClass As String = "frmSoftwareLicense."
    ''' <summary>
    ''' Add inserts a new LicenseMapper row. Modify updates the row for LicID and rewrites all of
    ''' its detail rows.
    ''' </summary>
    Public Enum eMode
        Add = 0
        Modify = 1
    End Enum

    Private Const cAddMode As String = "Add software license"
    Private Const cModifyMode As String = "Modify software license"

    ''' <summary>
    ''' Status bar prompts. UpDateStatusBar shows the first one whose field is still missing,
    ''' checking vendor, then name, then serial number, then associations.
    ''' </summary>
    Private Const cEnterName As String = "Enter 'Name' of license (e.g. Excel)"
    Private Const cVendor As String = "Enter 'Vendor' of license (e.g. Microsoft)"
    Private Const cEnterLicenseSerialNum As String = "Enter 'License/serial number'"
    Private Const cAddItemToAssociate As String = "Add 'items to associate with license'"
    Private Const cOKWhenComplete As String = "Press Add/Update when all details are as required"

    ''' <summary>
    ''' Used for every query in this form. Load calls it straight away, so it must be set before the
    ''' form is shown.
    ''' </summary>
    Public db As DBAccess
    ''' <summary>
    ''' Source of the FileMatch, RegMatch and OperatingSystems branches. If it is Nothing,
    ''' RefreshTree exits at once and the computer list is not built either.
    ''' </summary>
    Public MainTree As Infragistics.Win.UltraWinTree.UltraTree
    Private m_EditMode As eMode = eMode.Add
    ''' <summary>
    ''' A value of -1 means there is no stored record. LoadLicIDInfo only queries when the value is
    ''' zero or more, and btnOK_Click in Add mode replaces it with the ID of the new row.
    ''' </summary>
    Private m_LicID As Integer = -1
    ''' <summary>
    ''' Runs RefreshTree. It is started from Load and is not joined anywhere in this class.
    ''' </summary>
    Private m_RefreshThread As Thread
    Private m_ThreadAbort As Boolean = False
    ''' <summary>
    ''' Rows must carry AssetID, AssetType and AID columns. RefreshTree skips any row where one of
    ''' them is null or empty.
    ''' </summary>
    Private m_dtAssets As DataTable
    Private m_dtLicenseTypes As DataTable
    ''' <summary>
    ''' Declared WithEvents so that RowChanged re-runs UpDateStatusBar whenever an association row
    ''' is added.
    ''' </summary>
    Private WithEvents m_dtMapperDetails As DataTable
    ''' <summary>
    ''' Set only after a save completes without an exception, so a caller can tell whether the list
    ''' it shows needs reloading.
    ''' </summary>
    Private m_ModificationsMade As Boolean = False
    ''' <summary>
    ''' When set, this node is added as the first association while the form loads.
    ''' </summary>
    Private m_ReferringNode As Infragistics.Win.UltraWinTree.UltraTreeNode = Nothing

    Public Property ReferingTreeNode() As Infragistics.Win.UltraWinTree.UltraTreeNode
        Get
            Return m_ReferringNode
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinTree.UltraTreeNode)
            m_ReferringNode = Value
        End Set
    End Property

    Public ReadOnly Property ModificationMade() As Boolean
        Get
            Return m_ModificationsMade
        End Get
    End Property

    Public Property LicID() As Integer
        Get
            Return m_LicID
        End Get
        Set(ByVal Value As Integer)
            m_LicID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting Add resets LicID to -1, so assigning LicID and then EditMode = Add loses the ID. For
    ''' Modify, set LicID before the form loads, in either order.
    ''' </summary>
    Public Property EditMode() As eMode
        Get
            Return m_EditMode
        End Get
        Set(ByVal Value As eMode)
            m_EditMode = Value
            If Value = eMode.Add Then
                m_LicID = -1
            End If
        End Set
    End Property

    Public WriteOnly Property Assets() As DataTable
        Set(ByVal Value As DataTable)
            m_dtAssets = Value
        End Set
    End Property

    ''' <summary>
    ''' Hides rather than closes, so the caller can still read ModificationMade and the other
    ''' properties after ShowDialog returns.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")

        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Called after a successful save so that another licence can be entered. Both dates return to
    ''' the current time and the seat count to "0".
    ''' </summary>
    Private Sub ClearAllFields()
        Trace.WriteLine(cMyClass & "ClearAllFields")
        Try
            txtName.Text = ""
            txtVendor.Text = ""
            txtVersions.Text = ""
            cmbLicenseType.Text = ""
            txtNumLicenses.Text = "0"
            txtLicenseSerialNum.Text = ""
            txtLicensee.Text = ""
            dteFromDate.DateTime = Now
            dteToDate.DateTime = Now
            txtInfo1.Text = ""
            txtInfo2.Text = ""
            txtInfo3.Text = ""
            txtComment.Text = ""
            ' The table is created in Load. If this runs before Load, the call fails and the error
            ' is logged.
            m_dtMapperDetails.Rows.Clear()

        Catch excep As Exception
            LogError(cMyClass & "ClearAllFields", excep, False)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters here: the license types load first, then the association table and grid
    ''' are built, then the referring node is added, then the record is loaded, then the caption is
    ''' set, and last the tree thread starts.
    ''' </summary>
    Private Sub frmAddSoftwareLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine(cMyClass & "frmAddSoftwareLicense_Load")
        Try
            m_ModificationsMade = False
            m_dtLicenseTypes = New DataTable
            Dim dr As DataRow

            ' Fills the combo from the LicenseTypes table. The text is not restricted to these
            ' entries, and whatever text is typed is saved as is.
            db.FillDataTable("SELECT LicenseType FROM LicenseTypes ORDER BY LicenseType", m_dtLicenseTypes)
            For Each dr In m_dtLicenseTypes.Rows
                cmbLicenseType.Items.Add(CType(dr.Item(0), String))
            Next

            Dim tmpColumns() As Data.DataColumn

            ' In-memory list of associations shown in the grid. Value1 to Value4 carry the data
            ' saved to LicenseMapperDetails.
            m_dtMapperDetails = New DataTable
            m_dtMapperDetails.Columns.Add("Association type", Type.GetType("System.String"))
            m_dtMapperDetails.Columns.Add("Message", Type.GetType("System.String"))
            m_dtMapperDetails.Columns.Add("Value1", Type.GetType("System.String"))
            m_dtMapperDetails.Columns.Add("Value2", Type.GetType("System.String"))
            m_dtMapperDetails.Columns.Add("Value3", Type.GetType("System.String"))
            m_dtMapperDetails.Columns.Add("Value4", Type.GetType("System.String"))

            ' The key is Association type plus Message, so adding the same item twice raises a
            ' ConstraintException in AddToMapperDetails and only one row is kept.
            ReDim tmpColumns(1)
            tmpColumns(0) = m_dtMapperDetails.Columns.Item("Association type")
            tmpColumns(1) = m_dtMapperDetails.Columns.Item("Message")
            m_dtMapperDetails.PrimaryKey = tmpColumns

            ' The grid must be bound before the layout code below, because Bands(0) and its
            ' columns only exist once a data source is set.
            UltraGrid1.DataSource = m_dtMapperDetails

            'Setup the layout properties of the grid;
            UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
            UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            UltraGrid1.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
            UltraGrid1.DisplayLayout.Bands(0).Override.MaxSelectedRows = 1

            'Setup the style i.e remove double lines between column and rows etc;
            UltraGrid1.DisplayLayout.Bands(0).Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
            UltraGrid1.DisplayLayout.Bands(0).Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            UltraGrid1.DisplayLayout.Appearance.BackColor = SystemColors.Window
            ' The value columns stay hidden but remain in the table so btnOK_Click can save them.
            UltraGrid1.DisplayLayout.Bands(0).Columns("Value1").Hidden = True
            UltraGrid1.DisplayLayout.Bands(0).Columns("Value2").Hidden = True
            UltraGrid1.DisplayLayout.Bands(0).Columns("Value3").Hidden = True
            UltraGrid1.DisplayLayout.Bands(0).Columns("Value4").Hidden = True
            UltraGrid1.DisplayLayout.Bands(0).Columns("Association type").Width = 70
            UltraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn

            'Add the node that called us if it is set;
            If Not m_ReferringNode Is Nothing Then
                AddToMapperDetails(m_ReferringNode)
            End If

            ' LoadLicIDInfo can switch the mode back to Add when no single record is found, so the
            ' caption below is chosen only after it has run.
            If m_EditMode = eMode.Modify Then
                LoadLicIDInfo()
            End If

            If m_EditMode = eMode.Add Then
                Text = cAddMode
                btnOK.Text = "Add"
            ElseIf m_EditMode = eMode.Modify Then
                Text = cModifyMode
                btnOK.Text = "Update"
            End If

            ' UpDateStatusBar overwrites this text straight away with the first missing-field
            ' prompt, which is the vendor prompt on a blank form.
            UltraStatusBar1.Text = cEnterName
            UpDateStatusBar()

            ' The tree is filled on a lower-priority background thread so that the dialog appears
            ' before the copy and asset loop finish.
            m_RefreshThread = New Thread(AddressOf RefreshTree)
            m_RefreshThread.Name = "Add software license tree"
            m_RefreshThread.Priority = ThreadPriority.BelowNormal
            m_RefreshThread.Start()

        Catch excep As Exception
            LogError(cMyClass & "frmAddSoftwareLicense_Load", excep, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills every field and the association grid from the LicenseMapper row for m_LicID and its
    ''' LicenseMapperDetails rows.
    ''' </summary>
    Private Sub LoadLicIDInfo()
        Trace.WriteLine(cMyClass & "LoadLicIDInfo")
        Try
            Dim strSQL As String
            If m_LicID >= 0 Then
                strSQL = "SELECT Name, Vendor, Versions, LicenseType, NumLicenses," & _
                        " LicenseSerialNum, Licensee, FromDate, ToDate, Info1, Info2, Info3, Comments" & _
                        " FROM LicenseMapper WHERE LicID = " & m_LicID

                'Load the license details and fill the text boxes;
                m_dtMapperDetails.Rows.Clear()

                Dim dt As New DataTable
                db.FillDataTable(strSQL, dt)

                ' With zero rows, or more than one, the form falls back to Add mode. The
                ' association table is already empty at this point, but the text fields keep
                ' whatever they held before.
                If dt.Rows.Count <> 1 Then
                    Trace.WriteLine(cMyClass & "LoadLicIDInfo Rowcount <> 1 " & dt.Rows.Count)
                    m_EditMode = eMode.Add
                    Return
                End If

                Dim dr As DataRow = dt.Rows(0)

                txtName.Text = GetRowString(dr, "Name")
                txtVendor.Text = GetRowString(dr, "Vendor")
                txtVersions.Text = GetRowString(dr, "Versions")
                cmbLicenseType.Text = GetRowString(dr, "LicenseType")
                txtNumLicenses.Value = CType(GetRowInteger(dr, "NumLicenses", 0, True), Object)
                txtLicenseSerialNum.Text = GetRowString(dr, "LicenseSerialNum")
                txtLicensee.Text = GetRowString(dr, "Licensee")
                dteFromDate.DateTime = GetRowDate(dr, "FromDate")
                dteToDate.DateTime = GetRowDate(dr, "ToDate")
                txtInfo1.Text = GetRowString(dr, "Info1")
                txtInfo2.Text = GetRowString(dr, "Info2")
                txtInfo3.Text = GetRowString(dr, "Info3")
                txtComment.Text = GetRowString(dr, "Comments")

                ' Every stored association for this licence is loaded, in the order the database
                ' returns them.
                strSQL = "SELECT MapperType, Message, Value1, Value2, Value3, Value4" & _
                        " FROM LicenseMapperDetails WHERE LicID = " & m_LicID

                Dim dtMapperDetails As New DataTable
                db.FillDataTable(strSQL, dtMapperDetails)

                Dim drNew As DataRow
                For Each dr In dtMapperDetails.Rows
                    drNew = m_dtMapperDetails.NewRow
                    ' Stored types use underscores and the grid shows spaces, for example
                    ' "File_match" becomes "File match". btnOK_Click turns the spaces back into
                    ' underscores.
                    drNew("Association type") = GetRowString(dr, "MapperType").Replace("_", " ")
                    drNew("Message") = GetRowString(dr, "Message")
                    drNew("Value1") = GetRowString(dr, "Value1")
                    drNew("Value2") = GetRowString(dr, "Value2")
                    drNew("Value3") = GetRowString(dr, "Value3")
                    drNew("Value4") = GetRowString(dr, "Value4")
                    m_dtMapperDetails.Rows.Add(drNew)
                Next

            Else
                m_EditMode = eMode.Add
            End If

        Catch excep As Exception
            LogError(cMyClass & "LoadLicIDInfo", excep, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds UltraTree1 by copying three branches from MainTree and then adding a "My computers"
    ''' branch, grouped by asset type, from m_dtAssets.
    ''' </summary>
    Private Sub RefreshTree()
        '--------------------------------------------------------------
        'Update the internal tree view with all the of the assets;
        '--------------------------------------------------------------

        Dim nGrpID, nAssetNum, nAsset As Integer
        Dim strGroupType, strAssetID, strAssetType As String
        Dim sel1stGroup As Boolean = True
        Dim drAsset As DataRow
        Dim pDataRows() As DataRow

        Dim strCurrGroupType As String
        Dim upperGroupNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim nodeLeft As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim groupNode As Infragistics.Win.UltraWinTree.UltraTreeNode

        Trace.WriteLine(cMyClass & "RefreshTree Start")

        Try
            If MainTree Is Nothing Then
                Exit Try
            End If

            'firstly copy the tree from the main tree view;
            CopyTreeNodes("FileMatch", 1)
            CopyTreeNodes("RegMatch", 1)
            CopyTreeNodes("OperatingSystems", 2)

            'now add my computers and machines;
            If m_dtAssets Is Nothing Then
                Exit Try
            End If

            ' Sorting by AssetType first keeps every asset of one type together, so the loop can
            ' start a new group each time the type changes.
            pDataRows = m_dtAssets.Select(Nothing, "AssetType, AssetID")

            strCurrGroupType = ""
            ' The "M" tag prefix marks a grouping node. AfterSelect leaves Add disabled for it,
            ' and AddToMapperDetails adds nothing for it.
            nodeLeft = UltraTree1.Nodes.Add("MyComputers", "My computers")
            nodeLeft.Tag = "MMyComputers"

            upperGroupNode = nodeLeft
            Trace.WriteLine(cMyClass & "RefreshTree Add computer nodes")

            For Each drAsset In pDataRows

                strAssetID = ""
                strAssetType = ""
                nAsset = -1

                If Not drAsset.IsNull("AssetID") Then
                    strAssetID = CStr(drAsset.Item("AssetID"))
                End If
                If Not drAsset.IsNull("AssetType") Then
                    strAssetType = CStr(drAsset.Item("AssetType"))
                End If
                If Not drAsset.IsNull("AID") Then
                    nAsset = CInt(drAsset.Item("AID"))
                End If
                ' Rows missing an asset ID, an asset type or an AID are left out of the tree.
                If strAssetID.Length > 0 AndAlso strAssetType.Length > 0 AndAlso nAsset <> -1 Then

                    ' Only the label changes for win32: the group tag still holds the original
                    ' type text, for example "Mwin32".
                    If strAssetType <> strCurrGroupType Then
                        strCurrGroupType = strAssetType
                        Select Case strAssetType.ToLower
                            Case "win32" : strAssetType = "Windows"
                        End Select
                        ' Group keys are "0.n" and asset keys "0.n.m", and the asset keys use
                        ' nGrpID after the increment. The first group is "0.0" and its assets are
                        ' "0.1.0" and "0.1.1". The second group is "0.1" and its assets start at
                        ' "0.2.0". Group keys have two parts and asset keys three, so the two
                        ' never clash.
                        upperGroupNode = nodeLeft.Nodes.Add("0." & nGrpID, strAssetType)
                        upperGroupNode.Tag = "M" & strCurrGroupType
                        nGrpID += 1
                        nAssetNum = 0
                    End If

                    groupNode = upperGroupNode.Nodes.Add("0." & nGrpID & "." & nAssetNum, strAssetID)
                    ' AddToMapperDetails strips the "A" and stores the rest, the asset ID, as
                    ' Value1.
                    groupNode.Tag = "A" & strAssetID
                    nAssetNum += 1

                End If

            Next
        Catch e As Exception
            LogError(cMyClass & "RefreshTree", e, False)
        End Try

        Trace.WriteLine(cMyClass & "RefreshTree End")
    End Sub

    ''' <summary>
    ''' Copies one top-level branch of MainTree, found by its key, to the root of UltraTree1. If
    ''' MainTree has no node with that key, nothing is added.
    ''' </summary>
    Private Sub CopyTreeNodes(ByVal Key As String, ByVal nLevels As Integer)
        Dim destNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim idx As Integer

        Try
            Trace.WriteLine(cMyClass & "CopyTreeNodes Start '" & Key & "' " & nLevels)
            'Copy the node tree of a mapper file to our asset menu;
            Dim rootNode As Infragistics.Win.UltraWinTree.UltraTreeNode = MainTree.GetNodeByKey(Key)

            If Not rootNode Is Nothing Then
                'Change the "Key" for each node remove bit after the ' (' if one exists;
                Dim strText As String

                strText = rootNode.Text
                ' Drops a trailing count-style suffix from the label, for example "File matches
                ' (12)" becomes "File matches". The node key and tag are kept unchanged.
                idx = strText.LastIndexOf(" (")
                If idx >= 0 Then
                    strText = strText.Substring(0, idx)
                End If

                destNode = UltraTree1.Nodes.Add(rootNode.Key, strText)
                ' The tag is assigned by reference, so an ArrayList tag is the same instance in
                ' both trees.
                destNode.Tag = rootNode.Tag

                CopyTreeNodesN(rootNode, destNode, nLevels)
            End If

            Trace.WriteLine(cMyClass & "CopyTreeNodes Complete '" & Key & "' " & nLevels)
        Catch ex As Exception
            LogError(cMyClass & "CopyTreeNodes", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Recursive copy that goes at most nLevels deep below nDestNode. With nLevels = 1 only the
    ''' direct children are copied. Each copied label gets the same " (" suffix removal as the root.
    ''' </summary>
    Private Sub CopyTreeNodesN(ByVal nSrcNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal nDestNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal nLevels As Integer)
        Dim srcNode, destNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim idx As Integer

        Try
            If nLevels <= 0 Then
                Exit Sub
            End If

            For Each srcNode In nSrcNode.Nodes
                'Change the "Key" for each node remove bit after the ' (' if one exists;
                destNode = nDestNode.Nodes.Add(srcNode.Key, srcNode.Text)
                idx = destNode.Text.LastIndexOf(" (")
                If idx >= 0 Then
                    destNode.Text = destNode.Text.Substring(0, idx)
                End If
                destNode.Tag = srcNode.Tag
                CopyTreeNodesN(srcNode, destNode, nLevels - 1)
            Next

        Catch ex As Exception
            LogError(cMyClass & "CopyTreeNodesN", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Enables Add only for nodes whose tag names something that can be associated. The tag is
    ''' either a string or an ArrayList whose first item is that string.
    ''' </summary>
    Private Sub UltraTree1_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles UltraTree1.AfterSelect
        Dim AL As ArrayList
        Dim strType As String
        Dim AddEnabled As Boolean
        Dim strValue As String
        Dim ParentNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim NodeTag As Object

        Try
            btnAdd.Enabled = False

            If UltraTree1.SelectedNodes.Count = 0 Then
                Exit Sub
            End If

            ParentNode = UltraTree1.SelectedNodes(0)
            strValue = Nothing

            NodeTag = ParentNode.Tag
            If NodeTag Is Nothing Then
                Exit Sub
            Else
                Select Case NodeTag.GetType.Name
                    Case "ArrayList"
                        AL = CType(NodeTag, ArrayList)
                        strValue = CStr(AL.Item(0))

                    Case "String"
                        strValue = CStr(NodeTag)

                End Select
            End If

            Trace.WriteLine(cMyClass & "UltraTree1_AfterSelect Tag " & strValue)
            If strValue Is Nothing OrElse strValue.Length = 0 Then
                Exit Sub
            End If

            ' The first character gives the kind of node, and the rest is its value.
            strType = strValue.Substring(0, 1)
            strValue = strValue.Substring(1)

            AddEnabled = False

            'Does the node have a choice ?;
            Select Case strType
                ' The kinds A, F, O, N and R can become association rows. M and any other letter,
                ' including V and v, leave Add disabled.
                Case "A" : AddEnabled = True
                Case "F" : AddEnabled = True
                Case "O" : AddEnabled = True
                Case "N" : AddEnabled = True
                Case "R" : AddEnabled = True

                Case "M" : AddEnabled = False

            End Select

            If AddEnabled Then
                btnAdd.Enabled = True
            End If

        Catch ex As Exception
            LogError(cMyClass & "UltraTree1_AfterSelect", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Double-click skips the Add-button check, so V and v nodes, which only fill the vendor and
    ''' name boxes, are reached this way.
    ''' </summary>
    Private Sub UltraTree1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree1.DoubleClick
        Try
            If UltraTree1.SelectedNodes.Count = 0 Then Exit Sub
            AddToMapperDetails(UltraTree1.SelectedNodes(0))
        Catch ex As Exception
            LogError(cMyClass & "UltraTree1_DoubleClick", ex, False)
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            If UltraTree1.SelectedNodes.Count = 0 Then Exit Sub
            AddToMapperDetails(UltraTree1.SelectedNodes(0))
        Catch ex As Exception
            LogError(cMyClass & "btnAdd_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns one tree node into a grid row, or fills the vendor and name boxes, depending on its
    ''' tag's first character. Afterwards it clears the tree selection.
    ''' </summary>
    Private Sub AddToMapperDetails(ByVal activeNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        Dim AL As ArrayList
        Dim strTag As String
        Dim strType As String
        Dim drNew As DataRow
        Dim o As Object

        Try
            strTag = Nothing
            AL = Nothing

            o = activeNode.Tag
            If o Is Nothing Then
                Exit Sub
            Else
                Select Case o.GetType.Name
                    Case "ArrayList"
                        AL = CType(o, ArrayList)
                        strTag = CStr(AL.Item(0))
                    Case "String"
                        strTag = CStr(o)
                End Select
            End If

            Trace.WriteLine(cMyClass & "AddToMapperDetails Tag " & strTag)
            If strTag Is Nothing OrElse strTag.Length = 0 Then
                Exit Sub
            End If

            strType = strTag.Substring(0, 1)
            strTag = strTag.Substring(1)

            drNew = Nothing

            Select Case strType
                Case "A"    'asset has only one bit of info (asset ID);
                    drNew = m_dtMapperDetails.NewRow
                    drNew.Item("Association type") = LicenseMapperType.AssetID.ToString.Replace("_", " ")
                    drNew.Item("Message") = activeNode.Text
                    drNew.Item("Value1") = strTag
                    drNew.Item("Value2") = ""
                    drNew.Item("Value3") = ""
                    drNew.Item("Value4") = ""

                Case "F"    'file match has 4 items;
                    ' For F the ArrayList holds the tag string at index 0 and the four values at
                    ' indexes 1 to 4, so fewer than five items is rejected.
                    If AL Is Nothing OrElse AL.Count < 5 Then
                        Trace.WriteLine(cMyClass & "AddToMapperDetails Arg count wrong!")
                        Exit Sub
                    Else
                        drNew = m_dtMapperDetails.NewRow
                        drNew.Item("Association type") = LicenseMapperType.File_match.ToString.Replace("_", " ")
                        drNew.Item("Message") = activeNode.Text
                        drNew.Item("Value1") = AL.Item(1)
                        drNew.Item("Value2") = AL.Item(2)
                        drNew.Item("Value3") = AL.Item(3)
                        drNew.Item("Value4") = AL.Item(4)
                    End If

                Case "O"    'OS has 1 item;
                    drNew = m_dtMapperDetails.NewRow
                    drNew.Item("Association type") = LicenseMapperType.Operating_system.ToString.Replace("_", " ")
                    drNew.Item("Message") = activeNode.Text
                    drNew.Item("Value1") = strTag
                    drNew.Item("Value2") = ""
                    drNew.Item("Value3") = ""
                    drNew.Item("Value4") = ""

                Case "N"    'Serial number has 2 items;
                    drNew = m_dtMapperDetails.NewRow
                    drNew.Item("Association type") = LicenseMapperType.Serial_number.ToString.Replace("_", " ")
                    drNew.Item("Message") = activeNode.Text
                    ' Stores the node's own text and its parent's text. The node must have a
                    ' parent, or the exception is logged and no row is added.
                    drNew.Item("Value1") = activeNode.Text
                    drNew.Item("Value2") = activeNode.Parent.Text
                    drNew.Item("Value3") = ""
                    drNew.Item("Value4") = ""

                Case "R"    'RegMatch has 3 items;
                    ' For R the ArrayList holds the tag at index 0 and three values at indexes 1
                    ' to 3.
                    If AL Is Nothing OrElse AL.Count < 4 Then
                        Trace.WriteLine(cMyClass & "AddToMapperDetails Arg count wrong!")
                        Exit Sub
                    Else
                        drNew = m_dtMapperDetails.NewRow
                        drNew.Item("Association type") = LicenseMapperType.Registry_match.ToString.Replace("_", " ")
                        drNew.Item("Message") = activeNode.Text
                        drNew.Item("Value1") = AL.Item(1)
                        drNew.Item("Value2") = AL.Item(2)
                        drNew.Item("Value3") = AL.Item(3)
                        drNew.Item("Value4") = ""
                    End If

                Case "M"    'All my computers;
                    'could be set to copy all vendor/name/licensekey but;
                    '  add all computers, OS's and vendor/name/licensekey is date bloat;

                Case "V"    'Vendor filename only;
                    ' No row is created for V or v, so drNew stays Nothing and only the text boxes
                    ' change.
                    txtVendor.Text = activeNode.Text

                Case "v"    'Vendor/filename;
                    txtName.Text = activeNode.Text
                    txtVendor.Text = activeNode.Parent.Text

                Case Else : Trace.WriteLine(" Unknown category -> " & strType)

            End Select

            ' A duplicate Association type plus Message pair lands in the ConstraintException
            ' branch. It is traced and otherwise ignored, so the grid keeps the existing row.
            If Not drNew Is Nothing Then
                Try
                    m_dtMapperDetails.Rows.Add(drNew)
                Catch consEx As ConstraintException
                    Trace.WriteLine("frmSoftwareLicense.AddToMapperDetails Err " & consEx.Message)
                Catch ex As Exception
                    LogError(cMyClass & "AddToMapperDetails", ex, False)
                End Try
            End If

            ' Clearing the selection means the user has to reselect a node before adding it again.
            btnAdd.Enabled = False
            UltraTree1.SelectedNodes.Clear()

        Catch ex As Exception
            LogError(cMyClass & "AddToMapperDetails", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so key-ups in any child editor reach this handler and refresh the status
    ''' bar and the OK button.
    ''' </summary>
    Private Sub frmAddSoftwareLicense_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        UpDateStatusBar()
    End Sub

    Private Sub dtMapperDetailsChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_dtMapperDetails.RowChanged
        UpDateStatusBar()
    End Sub

    ''' <summary>
    ''' Returns True only when vendor, name and serial number hold non-blank text and the grid has
    ''' at least one row. The Finally block keeps btnOK's Enabled state matching that result, and an
    ''' exception counts as False.
    ''' </summary>
    Private Function UpDateStatusBar() As Boolean
        Dim ReturnVal As Boolean = False
        Try
            If txtVendor.Text.Trim.Length = 0 Then
                UltraStatusBar1.Text = cVendor
            ElseIf txtName.Text.Trim.Length = 0 Then
                UltraStatusBar1.Text = cEnterName
            ElseIf txtLicenseSerialNum.Text.Trim.Length = 0 Then
                UltraStatusBar1.Text = cEnterLicenseSerialNum
            ElseIf UltraGrid1.Rows.Count = 0 Then
                UltraStatusBar1.Text = cAddItemToAssociate
            Else
                UltraStatusBar1.Text = cOKWhenComplete
                ReturnVal = True
            End If
        Catch ex As Exception
            LogError(cMyClass & "UpDateStatusBar", ex, False)
        Finally
            If ReturnVal Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
        End Try
        Return ReturnVal
    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine(cMyClass & "btnHelp_Click")
        Try
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            LogError(cMyClass & "btnHelp_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the licence. In Add mode it inserts the LicenseMapper row and reads back its LicID. In
    ''' Modify mode it updates that row and deletes its old details. Both then insert one detail row
    ''' per grid row.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine(cMyClass & "btnOK_Click")
        Dim strName, strVendor, strLicenseSerialNum, strComment As String
        strName = txtName.Text
        strVendor = txtVendor.Text
        strLicenseSerialNum = txtLicenseSerialNum.Text

        Try
            ' Checks again that the required fields are filled, since OK could still be enabled
            ' from an earlier state.
            If Not UpDateStatusBar() Then
                Exit Sub
            End If

            Dim strSQL, strVersions, strLicensee As String
            Dim strType As String
            Dim nNumLics As Integer
            Dim dtFrom, dtTo As Date
            Dim strInfo1, strInfo2, strInfo3 As String

            strVersions = txtVersions.Text

            strType = cmbLicenseType.Text
            ' The numeric editor limits this to 0 to 999999999, which fits in an Integer.
            nNumLics = CInt(txtNumLicenses.Text)
            strLicensee = txtLicensee.Text

            dtFrom = dteFromDate.DateTime
            dtTo = dteToDate.DateTime

            strInfo1 = txtInfo1.Text
            strInfo2 = txtInfo2.Text
            strInfo3 = txtInfo3.Text
            strComment = txtComment.Text

            'OK upsert the information into the mapper table;
            If m_EditMode = eMode.Add Then
                strSQL = "INSERT INTO LicenseMapper (Name, Vendor, Versions, LicenseType, NumLicenses," & _
                        " LicenseSerialNum, Licensee, FromDate, ToDate, Info1, Info2, Info3, Comments)" & _
                        " VALUES('" & strName.Trim.Replace("'", "''") & "','" & _
                        strVendor.Trim.Replace("'", "''") & "','" & _
                        strVersions.Trim.Replace("'", "''") & "','" & _
                        strType.Trim.Replace("'", "''") & "', " & _
                        nNumLics & ",'" & _
                        strLicenseSerialNum.Trim.Replace("'", "''") & "','" & _
                        strLicensee.Trim.Replace("'", "''") & "'," & _
                        SQLDateFormat(db, dtFrom) & "," & _
                        SQLDateFormat(db, dtTo) & ",'" & _
                        strInfo1.Trim.Replace("'", "''") & "','" & _
                        strInfo2.Trim.Replace("'", "''") & "','" & _
                        strInfo3.Trim.Replace("'", "''") & "','" & _
                        strComment.Trim.Replace("'", "''") & "')"

                db.ExecuteNonQuery(strSQL)

                'Now find out the ID so we can add teh details to the database;
                strSQL = "SELECT LicID FROM LicenseMapper WHERE Name = '" & strName.Replace("'", "''") & "' AND LicenseSerialNum = '" & strLicenseSerialNum.Replace("'", "''") & "'"
                Dim strResult As String = db.ExecuteScalar(strSQL)
                Trace.WriteLine(cMyClass & "btnOK_Click LicID = " & strResult)
                m_LicID = CInt(strResult)
            Else    'modify
                ' Updates the row identified by LicID, which was set by the caller or by the
                ' duplicate-entry branch below.
                strSQL = "UPDATE LicenseMapper SET Name = '" & strName.Trim.Replace("'", "''") & "', " & _
                            "Vendor = '" & strVendor.Trim.Replace("'", "''") & "', " & _
                            "Versions = '" & strVersions.Trim.Replace("'", "''") & "', " & _
                            "LicenseType = '" & strType.Trim.Replace("'", "''") & "', " & _
                            "NumLicenses = " & nNumLics & ", " & _
                            "LicenseSerialNum = '" & strLicenseSerialNum.Trim.Replace("'", "''") & "', " & _
                            "Licensee = '" & strLicensee.Trim.Replace("'", "''") & "', " & _
                            "FromDate = " & SQLDateFormat(db, dtFrom) & ", " & _
                            "ToDate = " & SQLDateFormat(db, dtTo) & ", " & _
                            "Info1 = '" & strInfo1.Trim.Replace("'", "''") & "', " & _
                            "Info2 = '" & strInfo2.Trim.Replace("'", "''") & "', " & _
                            "Info3 = '" & strInfo3.Trim.Replace("'", "''") & "', " & _
                            "Comments = '" & strComment.Trim.Replace("'", "''") & "'" & _
                            " WHERE LicID = " & LicID
                db.ExecuteNonQuery(strSQL)

                'delete all the current mapper details and then re-add them (simplifies update);
                strSQL = "DELETE FROM LicenseMapperDetails WHERE LicID = " & LicID
                db.ExecuteNonQuery(strSQL)
            End If

            'Now insert all the rows from the mapper data table;
            Dim dr As DataRow
            Dim strMapperType, strMsg, strValue1 As String
            Dim strValue2, strValue3, strValue4 As String

            ' The type text goes back to its stored form, for example "Registry match" becomes
            ' "Registry_match".
            For Each dr In m_dtMapperDetails.Rows
                strMapperType = CStr(dr.Item("Association type"))
                strMsg = CStr(dr.Item("Message"))
                strValue1 = CStr(dr.Item("Value1"))
                strValue2 = CStr(dr.Item("Value2"))
                strValue3 = CStr(dr.Item("Value3"))
                strValue4 = CStr(dr.Item("Value4"))

                strSQL = "INSERT INTO LicenseMapperDetails(LicID, MapperType, Message," & _
                            " Value1, Value2, Value3, Value4) VALUES (" & _
                            LicID & ", '" & _
                            strMapperType.Replace(" ", "_").Replace("'", "''") & "','" & _
                            strMsg.Replace("'", "''") & "','" & _
                            strValue1.Replace("'", "''") & "','" & _
                            strValue2.Replace("'", "''") & "','" & _
                            strValue3.Replace("'", "''") & "','" & _
                            strValue4.Replace("'", "''") & "')"
                db.ExecuteNonQuery(strSQL)
            Next

            ' The fields and the grid are cleared in both modes. In Add mode the form stays open,
            ' still in Add mode, for the next licence.
            btnOK.Enabled = False
            ClearAllFields()

            '22 April 2008 - no longer tidy up the form on add only
            'we could easily be modifying;

            Dim frmMessage As New frmShowMessage
            frmMessage.Text = "Software license"
            If m_EditMode = eMode.Add Then
                frmMessage.Message = "License added successfully"
            Else
                frmMessage.Message = "License updated successfully"
            End If
            frmMessage.ShowDialog(Me)

            ' Only Modify mode closes the dialog with an OK result.
            If m_EditMode = eMode.Modify Then
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Hide()
            End If

            ' Reached only if every statement above succeeded.
            m_ModificationsMade = True

        Catch exce As OleDbException
            ' A failure here can happen after some of the statements have already run. Only the
            ' error code tested below leads to the prompt to edit the existing record instead.
            Trace.WriteLine("frmSoftwareLicense.btnOK_Click Failed to update database " & exce.Message)

            'violated the constraint of a unique index;
            If exce.ErrorCode = -2147467259 Then
                Dim form As New frmYesNo
                form.Text = "Duplicate entry"
                form.Message = "There is already an entry for this Vendor/Name/LicenseSerialNumber" & vbCrLf & vbCrLf & _
                             "Would you like to modify ?"

                form.ShowDialog(Me)

                If form.DialogResult = Windows.Forms.DialogResult.Yes Then
                    'user wants to modify, load details for existing record;
                    Try
                        Dim strLicID As String
                        Dim strSQL As String
                        ' Finds the existing record by vendor, name and serial number. On Yes,
                        ' LoadLicIDInfo replaces the values the user typed with the stored ones.
                        strSQL = "SELECT LicID FROM LicenseMapper WHERE Vendor = '" & strVendor.Replace("'", "''") & "' AND Name = '" & strName.Replace("'", "''") & "' AND LicenseSerialNum = '" & strLicenseSerialNum.Replace("'", "''") & "'"
                        strLicID = db.ExecuteScalar(strSQL)

                        ' An empty result leaves the form in Add mode with the user's values in
                        ' place.
                        If strLicID.Length > 0 Then
                            m_LicID = CInt(strLicID)
                            m_EditMode = eMode.Modify
                            Text = cModifyMode
                            btnOK.Text = "Update"
                            LoadLicIDInfo()
                        End If
                    Catch ex As Exception
                        LogError("frmSoftwareLicense.btnOK_Click", ex, False)
                    End Try
                End If
            End If
        Catch exc As Exception
            LogError("frmSoftwareLicense.btnOK_Click", exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Remove is enabled only while a grid row is selected.
    ''' </summary>
    Private Sub EnableDeleteButton()
        Trace.WriteLine(cMyClass & "EnableDeleteButton")
        Try
            btnDelete.Enabled = False
            If UltraGrid1.Selected.Rows.Count > 0 Then
                btnDelete.Enabled = True
            End If
        Catch ex As Exception
            LogError(cMyClass & "EnableDeleteButton", ex, False)
        End Try
    End Sub

    Private Sub UltraGrid1_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles UltraGrid1.AfterSelectChange
        Trace.WriteLine(cMyClass & "UltraGrid1_AfterSelectChange")
        Try
            EnableDeleteButton()
        Catch ex As Exception
            LogError(cMyClass & "UltraGrid1_AfterSelectChange", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling cell activation keeps the grid read-only. Clicking a cell selects its whole row
    ''' instead, which triggers AfterSelectChange and enables Remove.
    ''' </summary>
    Private Sub UltraGrid1_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles UltraGrid1.BeforeCellActivate
        Trace.WriteLine(cMyClass & "UltraGrid1_BeforeCellActivate")
        Try
            Dim nRow As Integer = e.Cell.Row.Index
            UltraGrid1.Selected.Rows.Clear()
            UltraGrid1.Rows(nRow).Selected = True
            e.Cancel = True
        Catch ex As Exception
            LogError(cMyClass & "UltraGrid1_BeforeCellActivate", ex, False)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Trace.WriteLine(cMyClass & "btnDelete_Click")
        Try
            If UltraGrid1.Selected.Rows.Count = 0 Then Exit Sub
            ' ListIndex is the row's position in the bound DataTable, so it still finds the right
            ' row after the user sorts the grid by clicking a header.
            Dim nRowIndex As Integer = UltraGrid1.Selected.Rows(0).ListIndex
            ' Grid rows are only ever added and never accepted, so Delete removes the row from the
            ' table outright rather than marking it. The row will therefore not be saved by
            ' btnOK_Click.
            m_dtMapperDetails.Rows(nRowIndex).Delete()
            btnDelete.Enabled = False
        Catch ex As Exception
            LogError(cMyClass & "btnDelete_Click", ex, False)
        End Try
    End Sub
End Class
