Option Explicit On 

''' <summary>
''' Shows a caller-supplied node collection in a tree and returns, through TableField, the Tag
''' string of the node the user accepts. Only nodes whose Tag is not Nothing can be accepted.
''' </summary>
Public Class frmSelectTableField

    Private Const cMyClass As String = "frmSelectTableField."

    Private m_TreeNodes As Infragistics.Win.UltraWinTree.TreeNodesCollection
    Private m_TableField As String

    ''' <summary>
    ''' Must be set before the form loads, because Load copies it into the tree once.
    ''' </summary>
    Public WriteOnly Property TreeNodes() As Infragistics.Win.UltraWinTree.TreeNodesCollection
        Set(ByVal Value As Infragistics.Win.UltraWinTree.TreeNodesCollection)
            m_TreeNodes = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until a tagged node is selected, and reset to Nothing whenever an untagged node
    ''' becomes active.
    ''' </summary>
    Public ReadOnly Property TableField() As String
        Get
            Return m_TableField
        End Get
    End Property

    Private Sub frmSelectTableField_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' An exception here is logged and swallowed, so the dialog still opens.
            UltraTree1.Nodes = m_TreeNodes
        Catch ex As Exception
            LogError(cMyClass & "frmSelectTableField_Load", ex, False)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' Hiding keeps the instance alive, so TableField can still be read after the dialog
        ' returns.
        Me.Hide()
    End Sub

    Private Sub UltraTree1_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles UltraTree1.AfterSelect
        Try
            Dim ActiveNode As Infragistics.Win.UltraWinTree.UltraTreeNode = UltraTree1.ActiveNode
            ' Tag is converted to String implicitly. A node without a Tag yields Nothing, which
            ' disables OK and clears the stored choice. If no node is active, the exception is
            ' logged and both stay as they were.
            Dim TableField As String = ActiveNode.Tag
            If TableField IsNot Nothing Then
                Me.btnOK.Enabled = True
                m_TableField = TableField
            Else
                Me.btnOK.Enabled = False
                m_TableField = Nothing
            End If
        Catch ex As Exception
            LogError(cMyClass & "UltraTree1_AfterSelect", ex, False)
        End Try
    End Sub

    Private Sub UltraTree1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree1.DoubleClick
        Try
            Dim ActiveNode As Infragistics.Win.UltraWinTree.UltraTreeNode = UltraTree1.ActiveNode
            Dim TableField As String = ActiveNode.Tag
            ' Double-clicking a tagged node accepts it at once, as OK would. On an untagged node
            ' the choice is only cleared and the dialog stays open.
            If TableField IsNot Nothing Then
                m_TableField = TableField
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Hide()
            Else
                m_TableField = Nothing
            End If
        Catch ex As Exception
            LogError(cMyClass & "UltraTree1_DoubleClick", ex, False)
        End Try
    End Sub

    Private Sub frmSelectTableField_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Same F1 handling as the system dialog: help errors are logged and the form stays open.
        If e.KeyCode = Windows.Forms.Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmSelectTableField_KeyDown", ex, False)
            End Try
        End If
    End Sub

End Class
