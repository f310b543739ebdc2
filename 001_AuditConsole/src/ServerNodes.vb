Public Class ServerNodes

    Public Class ServerNames
        Inherits CollectionBase

        ''' <summary>
        ''' Adds a server unless its name is Nothing or empty; a missing domain becomes "???" and
        ''' both values are trimmed before the duplicate check, so " pc01 " and "pc01" under the
        ''' same domain count once.
        ''' </summary>
        Public Sub Add(ByVal ServerName As String, ByVal Domain As String)
            'Only if a "Servername" has been given.
            If ServerName Is Nothing = False Then

                If ServerName.Length = 0 Then Exit Sub
                'Default the Domain (if necessary)
                If Domain Is Nothing OrElse Domain.Length = 0 Then Domain = "???"

                ServerName = ServerName.Trim
                Domain = Domain.Trim

                'Only add to the collection (if the combination of Servername and Domain Name is new).
                Dim bLoop As Boolean = False
                Dim nn As Server
                ' A linear scan of the whole list, so each Add costs time in proportion to the
                ' number of servers already held.
                For Each nn In List
                    If nn.ServerName = ServerName AndAlso nn.Domain = Domain Then
                        'Already in collection
                        bLoop = True
                        Exit For
                    End If
                Next

                If bLoop = False Then
                    'Not in the collection, so let's add it.
                    nn = New Server(ServerName, Domain)
                    Me.List.Add(nn)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Read-only name and domain pair stored in the collection; both values are set once by the
        ''' constructor.
        ''' </summary>
        Public Class Server

            Private mServerName As String
            Private mDomain As String

            ReadOnly Property ServerName() As String
                Get
                    Return mServerName
                End Get
            End Property

            ReadOnly Property Domain() As String
                Get
                    Return mDomain
                End Get
            End Property

            Public Sub New(ByVal ServerName As String, ByVal Domain As String)
                mServerName = ServerName
                mDomain = Domain
            End Sub

        End Class

    End Class

End Class
