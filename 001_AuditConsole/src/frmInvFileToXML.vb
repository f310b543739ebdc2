Option Strict Off
Option Explicit On 

Imports System.Xml
Imports System.IO
Imports AuditConsole.Utils

''' <summary>
''' Viewer form: the Load and Browse handlers pick an .inv file, expand it to temporary XML, parse
''' it into m_xmlDoc and rebuild UltraTree1 from it; Save writes m_xmlDoc out again.
''' </summary>
Public Class frmInvFileToXML
    Inherits System.Windows.Forms.Form
#Region "Private Consts & Vars"
	''' <summary>
	''' Prefix for the source names passed to LogError, so each logged entry names this class and
	''' the method.
	''' </summary>
	Private Const cMyClass As String = "frmInvFileToXML."

    ''' <summary>
    ''' Holds the parsed document. It is Nothing until a load succeeds and is reset to Nothing when
    ''' parsing fails, which is what btnSave_Click checks.
    ''' </summary>
    Dim m_xmlDoc As XmlDocument

    Dim m_FileName As String

    ''' <summary>
    ''' Designer caption, kept so the title can be rebuilt as the caption plus the current file
    ''' name.
    ''' </summary>
    Dim m_FormTitle As String
#End Region

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

        ' Must follow InitializeComponent, because Text is only set to the designer caption there.
        m_FormTitle = Me.Text
	End Sub
	
	Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
		' btnClose is also the form's CancelButton, so Escape takes the same path.
		Me.Close()
	End Sub

	Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
		LoadTree(False)
	End Sub

	Private Sub frmInvFileToXML_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Opens the file dialog as soon as the form loads; passing True makes a cancelled pick
		' close the form.
		LoadTree(True)
	End Sub

	' Load tree from the expanded inv file
	Private Sub LoadTree(ByVal OnLoad As Boolean)		
		Try
			Dim mNode As Xml.XmlNode
            Dim NameStr As String
            Dim blnEndTag As Boolean
            Dim bFnd As Boolean
            Dim Ref As Integer
            Dim tNode As Infragistics.Win.UltraWinTree.UltraTreeNode
			
            ' Ref is shared with NextNode by reference, so it keeps counting across every level
            ' and each added node gets a different first argument to Nodes.Add.
            Ref = 0
			' The tree is cleared before the dialog opens, so cancelling Browse leaves the tree
			' empty while m_xmlDoc and the title still hold the earlier file.
			UltraTree1.Nodes.Clear()
			Dim theDialog As OpenFileDialog = New OpenFileDialog
            With theDialog
				.ValidateNames = True
				.CheckPathExists = True
                .CheckFileExists = True

                .Filter = "inv Files|*.inv"
                .RestoreDirectory = True
            End With
			
            ' From Browse a cancel just returns and keeps the form open; only the load-time call
            ' closes it.
            If theDialog.ShowDialog <> DialogResult.OK Then
                ' didn't pick anything so..
                If OnLoad Then
                    ' just close
                    Me.Close()
                End If
                Exit Sub
            End If
            m_FileName = theDialog.FileName

            Text = m_FormTitle & "    " & System.IO.Path.GetFileName(m_FileName)

            ' ChangeExtension only changes the path string, so the expanded XML is written to a
            ' sibling .xml path.
            Dim TempFile As String = System.IO.Path.ChangeExtension(System.IO.Path.GetTempFileName(), ".xml")
            ' Lets the form repaint around the expansion, which runs on the UI thread.
            Application.DoEvents()

            Dim l As LZW.Codec = New LZW.Codec

            Try
                ' Inside this Try, a file that cannot be expanded is refused as one that does not
                ' parse is, and the earlier document is not kept under the new name.
                l.Expand(theDialog.FileName, TempFile)

                Application.DoEvents()

                m_xmlDoc = New XmlDocument
                m_xmlDoc.Load(TempFile)

            Catch ex As Exception
                m_xmlDoc = Nothing
                m_FileName = Nothing
                Me.Text = m_FormTitle

                ' delete temp file
                File.Delete(TempFile)

                Dim m As New frmShowMessage
                m.Text = "Bad inv file"
                m.Message = "File is not of a known format"
                m.ShowDialog(Me)

                Exit Sub

            End Try

            ' The tree and Save both work from m_xmlDoc in memory, so the temporary file is no
            ' longer needed.
            File.Delete(TempFile)


			' Walks the document's top-level nodes, including any declaration, and builds one
			' label per node in the same way NextNode does.
			For Each mNode In m_xmlDoc.ChildNodes
                blnEndTag = False
                bFnd = False
                NameStr = "<" & mNode.Name
                If Not mNode.Attributes Is Nothing Then
                    If mNode.Attributes.Count > 0 Then
                        For Each mAttNode As Xml.XmlNode In mNode.Attributes
                            NameStr = NameStr & " " & mAttNode.Name & "=" & mAttNode.Value
                        Next mAttNode
                        bFnd = True
                    End If
                End If


                ' A node with no children but with text is a text-like node. For example, a text
                ' node "abc" becomes "<#textabc>", and an empty element with attribute id=5
                ' becomes "<item id=5 />".
                If mNode.ChildNodes.Count = 0 Then
                    If mNode.InnerText.Length > 0 Then
                        NameStr = NameStr & mNode.InnerText & ">"
                    Else
                        NameStr = NameStr & " />"
                    End If
                Else
                    NameStr = NameStr & ">"
                    ' An element whose only child is text is collapsed onto one line, e.g.
                    ' "<name>abc</name>". Setting blnEndTag stops recursion, so that text gets no
                    ' separate node.
                    If mNode.ChildNodes.Count = 1 Then If mNode.ChildNodes.Item(0).Name = "#text" Then blnEndTag = True : NameStr = NameStr & mNode.ChildNodes.Item(0).Value & "</" & mNode.Name & ">"
                End If


                tNode = UltraTree1.Nodes.Add(Ref, NameStr)
                Ref = Ref + 1
                If blnEndTag = False Then
                    ' Recurses depth-first, adding this node's children beneath the tree node just
                    ' created.
                    NextNode(mNode, Ref, tNode)
                End If
            Next mNode


			Dim itemNode As Infragistics.Win.UltraWinTree.UltraTreeNode
			Dim childNode As Infragistics.Win.UltraWinTree.UltraTreeNode
			
            ' Only the top two levels are expanded; deeper nodes stay collapsed until the user
            ' opens them.
            Dim n As Infragistics.Win.UltraWinTree.NodeEnumerator = Me.UltraTree1.Nodes.GetEnumerator
            While n.MoveNext
                itemNode = n.Current
                itemNode.Expanded = True
                Dim c As Infragistics.Win.UltraWinTree.NodeEnumerator = itemNode.Nodes.GetEnumerator
                While c.MoveNext
                    childNode = c.Current
                    childNode.Expanded = True
                End While
            End While
				
		Catch ex As Exception
			' Failures are logged and shown to the user.
			LogError(cMyClass & "LoadTree", ex, False)
		End Try
	End Sub

    ''' <summary>
    ''' Adds each child of rNode under tNode and recurses into it. Because errors are caught here, a
    ''' failure ends only this subtree's loop and the caller carries on with its siblings.
    ''' </summary>
    Private Sub NextNode(ByVal rNode As System.Xml.XmlNode, ByRef Ref As Integer, ByVal tNode As Infragistics.Win.UltraWinTree.UltraTreeNode)
        Try

            Dim mNode As Xml.XmlNode
            Dim NameStr As String
            Dim blnEndTag As Boolean
            Dim bFnd As Boolean
            Dim tuNode As Infragistics.Win.UltraWinTree.UltraTreeNode


            For Each mNode In rNode


                blnEndTag = False
                bFnd = False
                NameStr = "<" & mNode.Name
                If Not mNode.Attributes Is Nothing Then
                    If mNode.Attributes.Count > 0 Then
                        For Each mAttNode As Xml.XmlNode In mNode.Attributes
                            NameStr = NameStr & " " & mAttNode.Name & "=" & mAttNode.Value
                        Next mAttNode
                        bFnd = True
                    End If
                End If


                If mNode.ChildNodes.Count = 0 Then
                    If mNode.InnerText.Length > 0 Then
                        NameStr = NameStr & mNode.InnerText & ">"
                    Else
                        NameStr = NameStr & " />"
                    End If
                Else
                    NameStr = NameStr & ">"
                    If mNode.ChildNodes.Count = 1 Then If mNode.ChildNodes.Item(0).Name = "#text" Then blnEndTag = True : NameStr = NameStr & mNode.ChildNodes.Item(0).Value & "</" & mNode.Name & ">"
                End If

                tuNode = tNode.Nodes.Add(Ref, NameStr)
                Ref = Ref + 1
                If blnEndTag = False Then
                    NextNode(mNode, Ref, tuNode)
                End If
            Next mNode

        Catch ex As Exception
            LogError(cMyClass & "NextNode", ex, False)
        End Try
    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try

            ' The licence check comes first, so unlicensed users see this message even when no
            ' file is loaded.
            If IsDemo Then
                Dim m As New frmShowMessage
                m.Text = "Not licenced copy"
                m.Message = "Save is only available to licenced users"
                m.ShowDialog(Me)
                Exit Sub
            End If

            If m_xmlDoc Is Nothing Then
                Dim m As New frmShowMessage
                m.Text = "Save Inv file as XML"
                m.Message = "No file to save"
                m.ShowDialog(Me)
                Exit Sub
            End If

            Dim theDialog As SaveFileDialog = New SaveFileDialog
            With theDialog
                .CheckPathExists = True
                .CheckFileExists = False
                .DefaultExt = "xml"
                .Filter = "Inv Files|*.xml"
                .Title = "Select XML file name"
                .FilterIndex = 1
                .AddExtension = True
                .RestoreDirectory = True
            End With
            ' Proposes the .inv file's own folder and name with an .xml extension.
            If Not m_FileName Is Nothing Then theDialog.FileName = System.IO.Path.ChangeExtension(m_FileName, ".xml")
            If theDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Save the xml
                If Not m_xmlDoc Is Nothing Then m_xmlDoc.Save(theDialog.FileName)
            End If

        Catch ex As Exception
            ' A save that fails is logged and shown to the user.
            LogError(cMyClass & "btnSave_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so the form receives F1 even while the tree or a button has focus.
    ''' </summary>
    Private Sub frmInvFileToXML_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1 opens the help file
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch eEX As Exception
                LogError(cMyClass & "frmInvFileToXML_KeyDown", eEX, False)
            End Try
        End If
    End Sub
End Class
