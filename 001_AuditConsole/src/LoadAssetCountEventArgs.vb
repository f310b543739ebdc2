Public Class LoadAssetCountEventArgs
    Inherits System.EventArgs

    'Type
    'NumLoaded
    'NumInError

    Public Shadows ReadOnly Type As LoadAssetType
    Public Shadows ReadOnly NumLoaded As Integer
    Public Shadows ReadOnly NumInError As Integer

    ''' <summary>
    ''' Holds the totals for one asset type. The fields are set only here, so handlers can read them
    ''' but not change them.
    ''' </summary>
    Public Sub New(ByVal mType As LoadAssetType, ByVal mNumLoaded As Integer, ByVal mNumInError As Integer)
        Me.Type = mType
        Me.NumLoaded = mNumLoaded
        Me.NumInError = mNumInError
    End Sub

End Class
