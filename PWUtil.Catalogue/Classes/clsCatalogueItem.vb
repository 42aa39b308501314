Imports JALREFEN.Interfaces

Namespace Classes

    ''' <summary>
    ''' One catalogue entry of the device list. Checked is the mark set in the catalogue
    ''' administration; it starts as the node's visibility.
    ''' </summary>
    Public Class clsCatalogueItem

        Private m_Node As IQuaneVelCatalogueNode
        Private m_Checked As Boolean

        Public Sub New(ByVal node As IQuaneVelCatalogueNode)
            m_Node = node
            m_Checked = node.Visible
        End Sub

        Public ReadOnly Property Node() As IQuaneVelCatalogueNode
            Get
                Return m_Node
            End Get
        End Property

        Public Property Checked() As Boolean
            Get
                Return m_Checked
            End Get
            Set(ByVal value As Boolean)
                m_Checked = value
            End Set
        End Property

    End Class

End Namespace
