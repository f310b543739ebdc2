' Stand-in for the COM classes ADOX.Table / ADOX.TableClass and their provider Properties: a table's
' name and type ("TABLE", "VIEW", "LINK", "SYSTEM TABLE"); the Jet link properties are read by Tables.Append.
Namespace ADOX

    Public Class Table

        Public Property Name As String
        Public Property ParentCatalog As Catalog
        Private m_Type As String = "TABLE"
        Private ReadOnly m_Properties As New Properties

        Public ReadOnly Property Type As String
            Get
                Return m_Type
            End Get
        End Property

        Public ReadOnly Property Properties As Properties
            Get
                Return m_Properties
            End Get
        End Property

        Friend Sub SetType(ByVal type As String)
            m_Type = type
        End Sub

    End Class

    Public Class TableClass
        Inherits Table
    End Class

    Public Class Properties

        Private ReadOnly m_Items As New Dictionary(Of String, [Property])(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal Index As String) As [Property]
            Get
                ' An unknown name is added here as a new, empty property, whereas ADOX raises an
                ' item-not-found error.
                If Not m_Items.ContainsKey(Index) Then m_Items(Index) = New [Property] With {.Name = Index}
                Return m_Items(Index)
            End Get
        End Property

        Friend Function ValueOf(ByVal name As String) As Object
            If m_Items.ContainsKey(name) Then Return m_Items(name).Value
            Return Nothing
        End Function

    End Class

    Public Class [Property]
        Public Property Name As String
        Public Property Value As Object
    End Class

End Namespace
