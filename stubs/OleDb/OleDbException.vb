' Stand-in for System.Data.OleDb.OleDbException (Mono leaves OleDb unimplemented): every database
' error of the SQLite-backed OleDb stand-in, with Jet's ErrorCode E_FAIL (-2147467259).
Namespace Global.System.Data.OleDb

    <Serializable>
    Public NotInheritable Class OleDbException
        Inherits Runtime.InteropServices.ExternalException

        Public Const E_FAIL As Integer = -2147467259

        Friend Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
            HResult = E_FAIL
        End Sub

        ''' <summary>Wraps any error from SQLite or from reading a value, keeping its message on one line.</summary>
        Friend Shared Function From(ByVal ex As Exception) As OleDbException
            If TypeOf ex Is OleDbException Then Return CType(ex, OleDbException)
            Dim text As String = ex.Message.Replace(vbCr, "").Replace(vbLf, " ")
            If text.StartsWith("SQLite error ") Then text = text.Substring(13)
            Return New OleDbException(text, ex)
        End Function

    End Class

End Namespace
