''' <summary>
''' Holds an immutable prefix and namespace URL pair, fixed by the constructor; clsXml registers
''' each pair for XPath queries and skips root xmlns attributes whose URL matches one.
''' </summary>
Public Class clsXmlNamespaceDesc
    Private m_NamespaceUrl As String
    Private m_Prefix As String
    
    Public Sub New(ByVal prefix As String, ByVal namespaceurl As String)
        m_NamespaceUrl = namespaceurl
        m_Prefix = prefix
    End Sub

    Public ReadOnly Property NamespaceUrl() As String
        Get
            Return m_NamespaceUrl
        End Get
    End Property

    Public ReadOnly Property Prefix() As String
        Get
            Return m_Prefix
        End Get
    End Property
End Class
