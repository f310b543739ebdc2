' Carries one progress report, holding a status message with maximum and current progress values,
' fixed at construction in read-only fields.
Imports System.Windows.Forms
Public Class RefreshEventArgs
    Inherits EventArgs

    Public ReadOnly CurrentStatus As String
    Public ReadOnly MaxProgress As Integer
    Public ReadOnly Progress As Integer

    Public Sub New(ByVal mCurrentStatus As String, ByVal mMaxProgress As Integer, ByVal mProgress As Integer)
        CurrentStatus = mCurrentStatus
        MaxProgress = mMaxProgress
        Progress = mProgress
    End Sub

End Class
