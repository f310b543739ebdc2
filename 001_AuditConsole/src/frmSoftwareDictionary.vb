''' <summary>
''' Builds the dictionary tree lazily and shows details for the selected node in the grid. On load,
''' every SWPackage row becomes a child of a single root node. Selecting a node that has no children
''' yet fills it in BeforeSelect, and AfterSelect then binds the grid for that same node. Each
''' node's Tag is one letter plus an id: "A" plus a package AID, "B" plus a signature RowId, or "C"
''' plus an asset AID. Those tags are what link the node builders to both select handlers. The db
''' field must be assigned before the form loads, because every query goes through it.
''' </summary>
Public Class frmSoftwareDictionary
  ''' <summary>
  ''' Prefix for the error titles passed to LogError, so each logged title names this form and the
  ''' failing method.
  ''' </summary>
  Private Const cMyClass As String = "frmSoftwareDictionary."

  ''' <summary>
  ''' Public so that the opener can assign it; Load and both select handlers call FillDataTable on
  ''' it with no null check.
  ''' </summary>
  Public db As DBAccess

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub frmSoftwareDictionary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Trace.WriteLine("frmSoftwareDictionary.frmSoftwareDictionary_Load")

    Try
      ' Clears card and override settings on the first band and turns its header on, before any
      ' data source is bound.
      With UltraGrid1.DisplayLayout.Bands(0)
        .CardSettings.Reset()
        .Override.Reset()
        .ResetHeaderVisible()
        .HeaderVisible = True
      End With
      UltraTree1.Override.ActiveNodeAppearance.BackColor = SystemColors.Highlight
      UltraTree1.Override.ActiveNodeAppearance.ForeColor = Color.White


      Dim dt As New DataTable
      Dim sql As String

      sql = "SELECT AID, CryPackage as [Package], MajorVersion, MinorVersion, Company "
      sql &= "FROM SWPackage"
      ' Package names (column 1) are decoded in place before the DataView is built, so the sort at
      ' the next step works on the readable names; null names are left null.
      db.FillDataTable(sql, dt)
      Dim dr As DataRow
      For Each dr In dt.Rows
        If dr.IsNull(1) = False Then
          dr(1) = EnDeCrypt(dr(1))
        End If
      Next dr

      ' An empty filter keeps every current row; the order is by name, then major version, then
      ' minor version.
      Dim dv As New DataView(dt, "", "Package,MajorVersion,MinorVersion", DataViewRowState.CurrentRows)
      Dim i As Integer
      Dim MajorVersion As String
      Dim MinorVersion As String
      Dim Package As String
      Dim VersionNo As String
      Dim Company As String

      UltraTree1.Nodes.Clear()
      ' The root has no Tag, so both select handlers stop early when it is chosen.
      Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = UltraTree1.Nodes.Add("Root", "Local Software Dictionary")
      Dim TypeNode As Infragistics.Win.UltraWinTree.UltraTreeNode
      For i = 0 To dv.Count - 1
        dr = dv(i).Row
        If dr.IsNull(1) Then
          Package = "Null"
        Else
          Package = dr(1)
        End If
        If dr.IsNull(2) Then
          MajorVersion = ""
        Else
          MajorVersion = dr(2)
        End If
        If dr.IsNull(3) Then
          MinorVersion = ""
        Else
          MinorVersion = dr(3)
        End If
        ' Joins the version parts: major "2" and minor "1" give " Version 2.1", major "" and minor
        ' "5" give " Version 5", and two empty parts add nothing.
        VersionNo = MajorVersion
        If VersionNo.Length > 0 Then
          If MinorVersion.Length > 0 Then
            VersionNo &= "." & MinorVersion
          End If
        Else
          VersionNo = MinorVersion
        End If
        If VersionNo.Length > 0 Then
          VersionNo = " Version " & VersionNo
        End If
        If dr.IsNull(4) Then
          Company = ""
        Else
          ' With a company the text becomes, for example, "Editor From 'Vendor'  Version 2.1"; the
          ' double space comes from the trailing and leading spaces.
          Company = " From '" & dr(4) & "' "
        End If
        ' The key is the node's sorted position i, and children extend it as "i.0", "i.1" so that
        ' keys stay unique under the root.
        TypeNode = node.Nodes.Add(i, Package & Company & VersionNo)
        TypeNode.Tag = "A" & dr(0)
      Next

    Catch ex As Exception
      Dim ErrTitle As String = cMyClass & "frmSoftwareDictionary_Load"
      LogError(ErrTitle, ex, False)
    End Try
  End Sub

  ''' <summary>
  ''' Adds one child per signature row of package aid, labelled "name - magic - size". Each child is
  ''' tagged "B" plus its RowId so that a later selection can look up assets by that row.
  ''' </summary>
  Private Sub AddFileNodes(ByVal RootNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal BaseRef As String, ByVal aid As Integer)
    Try
      Dim dt As New DataTable
      Dim sql As String

      sql = "SELECT FileName, Magic, [Size], Identifying, RowId FROM SWSignatureData WHERE AID = " & aid
      db.FillDataTable(sql, dt)
      Dim CompName As String
      Dim FName As String
      Dim i As Integer
      Dim dr As DataRow
      Dim TypeNode As Infragistics.Win.UltraWinTree.UltraTreeNode

      i = 0
      For Each dr In dt.Rows
        FName = BaseRef & "." & i
        CompName = EnDeCrypt(dr(0)) & " - " & dr(1) & " - " & dr(2)
        TypeNode = RootNode.Nodes.Add(FName, CompName)
        TypeNode.Tag = "B" & dr(4)
        i += 1
      Next dr

    Catch ex As Exception
      Dim ErrTitle As String = cMyClass & "AddFileNodes"
      LogError(ErrTitle, ex, False)
    End Try
  End Sub

  ''' <summary>
  ''' The aid argument receives the signature RowId taken from a "B" tag, not a package AID. The
  ''' method adds one child for each distinct asset whose found files include that exact name, size
  ''' and magic.
  ''' </summary>
  Private Sub AddAssetNodes(ByVal RootNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal BaseRef As String, ByVal aid As Integer)
    Try
      Dim dt As New DataTable
      Dim sql As String

      sql = "SELECT FileName, [Size], Magic FROM SWSignatureData WHERE RowId = " & aid
      db.FillDataTable(sql, dt)
      ' Only a single matching signature row is accepted; with zero or several rows a trace line
      ' is written and no children are added.
      If dt.Rows.Count <> 1 Then
        Trace.Write("frmSoftwareDictionary.AddAssetNodes Must return one row !! " & dt.Rows.Count)
        Exit Sub
      End If
      Dim dr As DataRow = dt.Rows(0)

      sql = "SELECT DISTINCT Asset.AID AS AID, Asset.AssetID "
      sql &= "FROM Asset LEFT JOIN Win32FilesFound ON Asset.AID = Win32FilesFound.AID "
      ' The decoded name is embedded as a SQL string literal; doubling single quotes keeps a name
      ' such as "o'brien.dll" inside the literal.
      sql &= "WHERE (((Win32FilesFound.Win32FilesFoundFileName)='" & EnDeCrypt(dr(0)).Replace("'", "''") & "') AND "
      sql &= "((Win32FilesFound.Win32FilesFoundSize)=" & CType(dr(1), Integer) & ") AND "
      sql &= "((Win32FilesFound.Win32FilesFoundMagic)=" & CType(dr(2), Integer) & "));"
      dt = New DataTable
      db.FillDataTable(sql, dt)

      Dim AssetID As String
      Dim FName As String
      Dim i As Integer
      Dim TypeNode As Infragistics.Win.UltraWinTree.UltraTreeNode

      i = 0
      For Each dr In dt.Rows
        FName = BaseRef & "." & i
        AssetID = dr(1)
        TypeNode = RootNode.Nodes.Add(FName, AssetID)
        ' The asset AID goes into the tag, and AfterSelect uses it to read that asset's
        ' Win32FilesFound rows.
        TypeNode.Tag = "C" & dr(0)

        i += 1
      Next dr

    Catch ex As Exception
      Dim ErrTitle As String = cMyClass & "AddAssetNodes"
      LogError(ErrTitle, ex, False)
    End Try
  End Sub

  ''' <summary>
  ''' Reports OK instead of Cancel, and hides rather than closes, so the instance keeps its loaded
  ''' tree for reuse.
  ''' </summary>
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Hide()
  End Sub

  Private Sub UltraTree1_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles UltraTree1.AfterSelect
    Trace.WriteLine("frmSoftwareDictionary.UltraTree1_AfterSelect")

    Try
      Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = UltraTree1.ActiveNode
      If IsNothing(oNode) Then Exit Sub

      Dim sTag As String = oNode.Tag
      Trace.WriteLine("frmSoftwareDictionary.UltraTree1_AfterSelect Tag " & sTag)
      If sTag Is Nothing Then Exit Sub

      Dim FNType As String = sTag.Substring(0, 1)
      Dim NodeId As String = sTag.Substring(1)
      Dim sql As String
      Dim dt As DataTable
      Dim dr As DataRow

      ' A binds the package's signature files; C binds the asset's found files and colours them
      ' against the package signatures.
      Select Case FNType
        Case "A"
          sql = "SELECT FileName, Magic, [Size], Identifying FROM SWSignatureData WHERE AID = " & NodeId
          dt = New DataTable("AID = " & NodeId)
          db.FillDataTable(sql, dt)
          For Each dr In dt.Rows
            dr(0) = EnDeCrypt(dr(0))
          Next
          UltraGrid1.DataSource = dt
          UltraGrid1.DisplayLayout.Bands(0).Columns(0).Width = 150
        Case "B"
        Case "C"
          Dim nSize As Integer
          Dim nMagic As Integer
          Dim cName As String
          Dim nSize2 As Integer
          Dim nMagic2 As Integer
          Dim cName2 As String
          Dim j As Integer

          sql = "SELECT Win32FilesFoundFileName,Win32FilesFoundSize,Win32FilesFoundMagic,Win32FilesFoundFilePath,Win32FilesFoundVersion,Win32FilesFoundCompanyName,Win32FilesFoundInternalName,Win32FilesFoundLanguage,Win32FilesFoundOriginalName,Win32FilesFoundProductName,Win32FilesFoundProductVersion,Win32FilesFoundDateTime,Win32FilesFoundFileFlags,Win32FilesFoundType,Win32FilesFoundCodePage,Win32FilesFoundFilesChanged,Win32FilesFoundCreateTime,Win32FilesFoundModifiedDateTime,Win32FilesFoundOSType,Win32FilesFoundAccessDateTime,Win32FilesFoundFileDescription,Win32FilesFoundLegalCopyRight,Win32FilesFoundIdentifying, Win32FilesFoundPAID FROM Win32FilesFound WHERE AID = " & NodeId & " ORDER BY Win32FilesFoundFilePath, Win32FilesFoundFileName"
          dt = New DataTable("AID = " & NodeId)
          Trace.WriteLine("frmSoftwareDictionary.UltraTree1_AfterSelect sql " & sql)
          db.FillDataTable(sql, dt)
          ' Cell appearance is reset before the new table is bound, so colours from an earlier
          ' asset are not carried over.
          UltraGrid1.DisplayLayout.Override.ResetCellAppearance()
          UltraGrid1.DataSource = dt
          UltraGrid1.DisplayLayout.Bands(0).Columns(0).Width = 150

          ' An asset node sits under a file node under a package node, so the grandparent's tag,
          ' minus its "A", is the package AID.
          Dim ProductID As String = CType(oNode.Parent.Parent.Tag, String)
          Trace.WriteLine("ProductID = " & ProductID)

          sql = "SELECT FileName, [Size], Magic, Identifying FROM SWSignatureData WHERE AID = " & ProductID.Substring(1)
          Dim dt2 As New DataTable
          Trace.WriteLine("frmSoftwareDictionary.UltraTree1_AfterSelect sql " & sql)
          db.FillDataTable(sql, dt2)
          Dim Identifying As Integer
          ' Compares every signature with every found-file row, matching on size, magic and the
          ' upper-cased, trimmed name. For example, signature "setup.exe", 1024, 77 matches found
          ' "SETUP.EXE ", 1024, 77; the row turns cyan if Identifying is non-zero and green
          ' otherwise.
          For Each dr In dt2.Rows
            cName = EnDeCrypt(dr(0)).ToUpper.Trim
            nSize = CType(dr(1), Integer)
            nMagic = CType(dr(2), Integer)

            For j = 0 To dt.Rows.Count - 1
              cName2 = CStr(dt.Rows(j)(0)).ToUpper.Trim
              nSize2 = dt.Rows(j)(1)
              nMagic2 = dt.Rows(j)(2)

              If nSize = nSize2 AndAlso nMagic = nMagic2 AndAlso cName = cName2 Then
                Identifying = CType(dr(3), Integer)
                If Identifying <> 0 Then
                  UltraGrid1.Rows(j).Appearance.BackColor = Color.Cyan
                Else
                  UltraGrid1.Rows(j).Appearance.BackColor = Color.Green
                End If
              End If

            Next
          Next

          ' Grid row j is treated as data row j. This pass runs last, so tomato overrides any cyan
          ' or green set above.
          j = 0
          For Each dr In dt.Rows
            ' Column 23 of the select list is Win32FilesFoundPAID, and its value is what gets
            ' stored in Identifying here.
            Identifying = CType(dr(23), Integer)

            If Identifying = 0 Then
              UltraGrid1.Rows(j).Appearance.BackColor = Color.Tomato
            End If

            j += 1
          Next dr

      End Select

    Catch ex As Exception
      Dim ErrTitle As String = cMyClass & "UltraTree1_AfterSelect"
      LogError(ErrTitle, ex, False)
    End Try
  End Sub

  Private Sub frmSoftwareDictionary_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    Try
      Dim half As Integer
      half = Me.Width / 2
    Catch ex As Exception
      Dim ErrTitle As String = cMyClass & "frmSoftwareDictionary_Resize"
      LogError(ErrTitle, ex, False)
    End Try
  End Sub

  ''' <summary>
  ''' Uses only the first new selection. Children are built from the tag just before the node
  ''' becomes active, so a node is filled on its first selection.
  ''' </summary>
  Private Sub UltraTree1_BeforeSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.BeforeSelectEventArgs) Handles UltraTree1.BeforeSelect
    Try
      Dim sTag As String = CType(e.NewSelections(0).Tag, String)
      Trace.WriteLine("frmSoftwareDictionary.UltraTree1_BeforeSelect Tag " & sTag)
      If sTag Is Nothing Then Exit Sub

      Dim FNType As String = sTag.Substring(0, 1)
      Dim NodeId As String = sTag.Substring(1)

      'if last field is a filename, need to add the fields to the list
      Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = e.NewSelections(0)
      ' A node that already has children is skipped, so selecting it again does not add duplicate
      ' children.
      If node.Nodes.Count > 0 Then Exit Sub

      Select Case FNType
        Case "A"
          AddFileNodes(node, node.Key, CType(NodeId, Integer))
        Case "B"
          AddAssetNodes(node, node.Key, CType(NodeId, Integer))
        Case "C"
      End Select

    Catch ex As Exception
      Dim ErrTitle As String = cMyClass & "UltraTree1_BeforeSelect"
      LogError(ErrTitle, ex, False)
    End Try
  End Sub

  ''' <summary>
  ''' Works whichever control has focus, because the designer sets KeyPreview on the form.
  ''' </summary>
  Private Sub frmSoftwareDictionary_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    If e.KeyCode = Keys.F1 Then
      Try
        Help.ShowHelp(Me, UserSettings.HelpFileName)
      Catch ex As Exception
        Dim ErrTitle As String = cMyClass & "frmSoftwareDictionary_KeyDown"
        LogError(ErrTitle, ex, False)
      End Try
    End If
  End Sub
End Class
