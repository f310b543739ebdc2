Imports Infragistics.Win.UltraWinTree

Public Class NodeComputerDomain
    Inherits UltraTreeGroupNode

    ''' <summary>
    ''' Text is the AssetID up to its last backslash, so "DOM\PC1" gives "DOM" and, in group 7, Key
    ''' "Grp7MWorkGroupDomain,DOM". An AssetID without a backslash makes Substring throw.
    ''' </summary>
    Public Sub New(ByVal GroupID As Integer, ByVal AssetID As String)

        Me.GroupID = GroupID
        Tag = "MWorkGroupDomain"
        Text = AssetID.Substring(0, AssetID.LastIndexOf("\"c))
        Key = String.Format("Grp{0}MWorkGroupDomain,{1}", Me.GroupID, Text)

    End Sub

End Class
