Public Class RemoteAuditEventArgs
    Inherits System.EventArgs

    Public ReadOnly AssetType As String
    Public ReadOnly AssetID As String
    Public ReadOnly Section As String
    Public ReadOnly Item As String
    Public ReadOnly MaxProgress As Integer
    Public ReadOnly Progress As Integer

    Public Sub New(ByVal mAssetType As String, ByVal mAssetID As String, ByVal mSection As String, ByVal mItem As String, ByVal mMaxProgress As Integer, ByVal mProgress As Integer)
        AssetType = mAssetType
        AssetID = mAssetID
        Section = mSection
        ' The prefix test ignores case, and Substring(6) drops exactly the six characters of
        ' "WIN32_", so "Win32_Processor" is stored as "Processor" and other items are kept
        ' unchanged.
        If mItem.ToUpper.StartsWith("WIN32_") Then
            Item = mItem.Substring(6)
        Else
            Item = mItem
        End If
        MaxProgress = mMaxProgress
        Progress = mProgress
    End Sub
End Class
