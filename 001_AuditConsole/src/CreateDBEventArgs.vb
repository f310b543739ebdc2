''' <summary>
''' Event data carrying one progress value; it is fixed once constructed.
''' </summary>
Public Class CreateDBEventArgs
    Inherits EventArgs

    Public Readonly Progress As Integer

    Public Sub New(ByVal mProgress As Integer)
        Progress = mProgress
    End Sub
End Class
