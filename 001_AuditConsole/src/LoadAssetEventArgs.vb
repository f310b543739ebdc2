Public Class LoadAssetEventArgs
    Inherits System.EventArgs


    Public Shadows ReadOnly AssetType As String
    Public Shadows ReadOnly AssetID As String
    Public Shadows ReadOnly Section As String
    Public Shadows ReadOnly Item As String
    ''' <summary>
    ''' Progress values are stored unchecked, and nothing here keeps Progress within 0 to
    ''' MaxProgress.
    ''' </summary>
    Public Shadows ReadOnly MaxProgress As Integer
    Public Shadows ReadOnly Progress As Integer

    Public Sub New( _
            ByVal mAssetType As String, _
            ByVal mAssetID As String, _
            ByVal mSection As String, _
            ByVal mItem As String, _
            ByVal mMaxProgress As Integer, _
            ByVal mProgress As Integer)
        Me.AssetType = mAssetType
        Me.AssetID = mAssetID
        Me.Section = mSection
        ' Drops a leading Win32_ prefix in any letter case, so Win32_BIOS and WIN32_BIOS both
        ' become BIOS. mItem must not be Nothing, because ToUpper is called on it.
        If (mItem.ToUpper.StartsWith("WIN32_")) Then
            Me.Item = mItem.Substring(6)
        Else
            Me.Item = mItem
        End If
        Me.MaxProgress = mMaxProgress
        Me.Progress = mProgress
    End Sub
End Class
