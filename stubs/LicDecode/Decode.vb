' Stand-in for the licence decoder library (not available here). It always refuses to decode, so the
' console runs as the unlicensed demo; its demo limits and expiry checks stay in force.
Namespace Licence
    Public Class Decode
        ''' <summary>What a decoded licence carries; it stays empty because nothing is ever decoded.</summary>
        Public Class Details
            Public Licensor As String = ""
            Public Postcode As String = ""
            Public LicenceCount As String = ""
            Public ExpiryDate As String = ""
            Public CreationDate As String = ""
        End Class

        Public ReadOnly LicenceDetail As New Details

        ''' <summary>Returns the error text: "" would mean decoded, and this stand-in never decodes.</summary>
        Public Function DecodeLicence(ByVal licence As String) As String
            Return "The licence cannot be decoded"
        End Function
    End Class
End Namespace
