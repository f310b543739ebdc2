Public Class UltraTreeGroupNode
    Inherits Infragistics.Win.UltraWinTree.UltraTreeNode

    ''' <summary>
    ''' Starts at 0 until assigned, and derived node classes can change it directly without going
    ''' through GroupID.
    ''' </summary>
    Protected m_GroupID As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property GroupID() As Integer
        Get
            Return m_GroupID
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is stored unchecked, including zero and negatives.
            m_GroupID = Value
        End Set
    End Property

End Class
