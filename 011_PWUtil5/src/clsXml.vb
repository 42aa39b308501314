Imports System.Xml

''' <summary>
''' XmlDocument that keeps an XmlNamespaceManager for XPath queries. The manager exists only after
''' XmlStream has been set; until then queries run without namespaces.
''' </summary>
Public Class clsXml
    Inherits System.Xml.XmlDocument
    Private m_Namespace As XmlNamespaceManager
    ''' <summary>
    ''' Prefixes supplied by the caller; they are registered before the document's own declarations
    ''' and win over them for the same URL.
    ''' </summary>
    Private m_NamespaceList As List(Of clsXmlNamespaceDesc) = Nothing
    ''' <summary>
    ''' Initialisiert 
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Initialisiert 
    ''' </summary>
    Public Sub New(ByVal namespacelist As List(Of clsXmlNamespaceDesc))
        m_NamespaceList = namespacelist
    End Sub

    ''' <summary>
    ''' Initialisiert 
    ''' </summary>
    Public Sub New(ByVal prefix As String, ByVal namespaceurl As String)
        m_NamespaceList = New List(Of clsXmlNamespaceDesc)()
        m_NamespaceList.Add(New clsXmlNamespaceDesc(prefix, namespaceurl))
    End Sub

    ''' <summary>
    ''' Nothing until XmlStream is assigned; calling Load or LoadXml directly does not build it.
    ''' </summary>
    Public ReadOnly Property NamespaceManager() As XmlNamespaceManager
        Get
            Return m_Namespace
        End Get
    End Property
    ''' <summary>
    ''' Stream Zugriff auf insbes. Informationen des Knotens. Weg für GetInformation
    ''' </summary>
    ''' <value>Setzen des Xml Streams</value>
    Public WriteOnly Property XmlStream() As String
        Set(ByVal Value As String)
            Dim attr As System.Xml.XmlAttribute
            Dim attrName As String
            Dim attrNameTmp As String

            ' The document must be loaded first because the manager uses its NameTable and is
            ' filled from its root attributes. Each assignment replaces the manager and drops
            ' earlier registrations.
            MyBase.LoadXml(Value)
            m_Namespace = New XmlNamespaceManager(Me.NameTable)
            If Not m_NamespaceList Is Nothing Then
                For Each namespacedesc As clsXmlNamespaceDesc In m_NamespaceList
                    m_Namespace.AddNamespace(namespacedesc.Prefix, namespacedesc.NamespaceUrl)
                Next
            End If
            ' Only declarations on the root element are picked up; namespaces declared deeper need
            ' a caller-supplied prefix.
            For i As Integer = 0 To DocumentElement.Attributes.Count - 1
                attr = DocumentElement.Attributes.Item(i)
                attrName = attr.Name
                ' XPath 1.0 has no default namespace, so the unprefixed xmlns is registered under
                ' the prefix "x" and queries must write x:name for such elements.
                If attrName = "xmlns" Then
                    attrName = "x"
                Else
                    attrNameTmp = attrName
                    ' An attribute without "xmlns:" is ordinary and skipped; "xmlns:a" yields the
                    ' prefix "a".
                    attrName = attrName.Replace("xmlns:", "")
                    If attrName = attrNameTmp Then
                        attrName = ""
                    End If
                End If
                If attrName <> "" Then
                    If Not m_NamespaceList Is Nothing Then
                        For Each namespacedesc As clsXmlNamespaceDesc In m_NamespaceList
                            ' A URL already covered by a caller-supplied prefix is not registered
                            ' again, so queries must use the caller's prefix for it.
                            If namespacedesc.NamespaceUrl = attr.Value Then
                                attrName = ""
                                Exit For
                            End If
                        Next
                    End If
                End If
                If (attrName) <> "" Then
                    m_Namespace.AddNamespace(attrName, attr.Value)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Fügt einen Knoten ein
    ''' </summary>
    ''' <param name="parent">übergeordneter Knoten</param>
    ''' <param name="name">Name</param>
    Public Function AddElement(ByVal parent As Object, ByVal name As String) As XmlElement
        ' CreateElement without a namespace puts the element in no namespace, even under a default
        ' xmlns. A Nothing parent leaves it unattached; a parent other than XmlElement is cast to
        ' XmlDocument.
        Dim element As XmlElement = CreateElement(name)
        If Not parent Is Nothing Then
            If TypeOf (parent) Is XmlElement Then
                CType(parent, XmlElement).AppendChild(element)
            Else
                CType(parent, XmlDocument).AppendChild(element)
            End If
        End If
        Return element
    End Function

    ''' <summary>
    ''' Fügt ein Attribute ein
    ''' </summary>
    ''' <param name="element">übergeordneter Knoten</param>
    ''' <param name="name">Attribute</param>
    ''' <param name="data">Daten</param>
    ''' <returns>die Attribute</returns>
    Public Function AddAttribute(ByVal element As XmlElement, ByVal name As String, ByVal data As String) As XmlAttribute
        ' As in AddElement, a Nothing element leaves the attribute created but unattached.
        Dim lnode As XmlAttribute = CreateAttribute(name)
        lnode.Value = data
        If Not element Is Nothing Then
            element.Attributes.Append(lnode)
        End If
        Return lnode
    End Function

    ''' <summary>
    ''' Gibt einen Knoten anhand eine x-Path Ausdrucks zurück
    ''' </summary>
    Public Overloads Function SelectSingleNode(ByVal xpath As String) As XmlNode
        ' Hides the base method so plain calls use the manager once it exists; calls through an
        ' XmlDocument or XmlNode reference reach the base version without it.
        If m_Namespace Is Nothing  Then
            Return MyBase.SelectSingleNode(xpath)
        Else
            Return MyBase.SelectSingleNode(xpath, m_Namespace)
        End If
    End Function

    ''' <summary>
    ''' Gibt einen Knoten anhand eine x-Path Ausdrucks pro Rootnode zurück
    ''' </summary>
    ''' <param name="Path">xpath-Ausdruck</param>
    ''' <param name="rootnode">Rootnode (null für default = SelectNodeSingle)</param>
    ''' <returns>Node oder nothing</returns>
    Public Function GetFirstElement(ByVal Path As String, Optional ByVal rootnode As XmlElement = Nothing) As XmlElement
        ' An empty path returns rootnode itself, which may be Nothing. Any XPath or cast error
        ' gives Nothing, e.g. when the path selects an attribute or text node.
        Try
            If Path = "" Then
                Return rootnode
            Else
                If rootnode Is Nothing Then
                    Return CType(SelectSingleNode(Path), XmlElement)
                Else
                    If Not m_Namespace Is Nothing Then
                        Return CType(rootnode.SelectSingleNode(Path, m_Namespace), XmlElement)
                    Else
                        Return CType(rootnode.SelectSingleNode(Path, m_Namespace), XmlElement)
                    End If
                End If
            End If
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Liste alle Elemente auf, die im Xml Element 'Item' aufweisen und liefert die Elem Liste zurück.
    ''' </summary>
    ''' <param name="Item">Item</param>
    ''' <param name="data">Data</param>
    Public Function FindElements(ByVal Item As String, ByVal data As String) As XmlNodeList
        Return DocumentElement.GetElementsByTagName(Item)
    End Function

    ''' <summary>
    ''' Nächstes Geschwisterelement
    ''' </summary>
    ''' <param name="element">Element</param>
    Public Function GetNextElement(ByVal element As XmlElement) As XmlElement
        Dim node As XmlNode = element.NextSibling

        ' Skips text, whitespace and comment nodes; returns Nothing when no later sibling element
        ' exists.
        Do While Not node Is Nothing AndAlso node.NodeType <> XmlNodeType.Element
            node = node.NextSibling
        Loop
        Return CType(node, XmlElement)
    End Function

    ''' <summary>
    ''' Erstes Kindelement
    ''' </summary>
    ''' <param name="element">Element</param>
    Public Function GetFirstChildElement(ByVal element As XmlElement) As XmlElement
        Dim node As XmlNode = element.FirstChild
        ' Same skipping as GetNextElement, starting at the first child; Nothing when there is no
        ' child element.
        Do While Not node Is Nothing AndAlso node.NodeType <> XmlNodeType.Element
            node = node.NextSibling
        Loop
        Return CType(node, XmlElement)
    End Function

    ''' <summary>
    ''' gibt eine Information zurück
    ''' </summary>
    ''' <param name="Item">XPath</param>
    Public Function GetInformation(ByVal Item As String, Optional ByVal rootnode As XmlElement = Nothing, Optional ByVal defval As String = "") As String
        Dim res As String = ""
        Dim Location As String = clsFile.GetPath(Item)
        ' Item is split by clsFile into a location and an attribute name; a trailing "/" is
        ' removed so the location works as an XPath.
        If Right$(Location, 1) = "/" Then
            Location = Left$(Location, Len(Location) - 1)
        End If
        Dim Attribute As String = clsFile.StripPath(Item)
        Dim lelement As XmlElement = Nothing
        ' An empty location reads the attribute from rootnode, or from the document root when no
        ' rootnode is given.
        If Location <> "" Then
            If Not rootnode Is Nothing Then
                If Not m_Namespace Is Nothing Then
                    lelement = CType(rootnode.SelectSingleNode(Location, m_Namespace), XmlElement)
                Else
                    lelement = CType(rootnode.SelectSingleNode(Location), XmlElement)
                End If
            Else
                lelement = CType(SelectSingleNode(Location), XmlElement)
            End If
        Else
            If rootnode Is Nothing Then
                lelement = DocumentElement
            Else
                lelement = rootnode
            End If
        End If
        If Not (lelement Is Nothing) Then
            res = GetInformationByElement(lelement, Attribute, defval)
        Else
            ' No matching element returns defval.
            res = defval
        End If
        Return res
    End Function

    ''' <summary>
    ''' liefert die Information zu einem Item eleemnt
    ''' </summary>
    ''' <param name="element">Element</param>
    ''' <param name="Item">Name des Attributes</param>
    ''' <param name="defval">Defaultwert</param>
    Public Function GetInformationByElement(ByVal element As XmlElement, ByVal Item As String, Optional ByVal defval As String = "") As String
        Dim ret As String = defval

        If Not element Is Nothing Then
            ' GetNamedItem matches the qualified name, so a prefixed attribute needs its prefix in
            ' Item.
            Dim attr As XmlAttribute = CType(element.Attributes.GetNamedItem(Item), XmlAttribute)
            If Not (attr Is Nothing) Then
                Try
                    ret = attr.Value
                Catch
                End Try
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' liefert die Elementvalue eines Elementes anhand des pfades.
    ''' </summary>
    ''' <param name="Path">Path der Abgefragt werden soll</param>
    ''' <param name="rootnode">root Element</param>
    ''' <returns>liefert den wert zurück. defval wenn kein wert gefunden wurde.</returns>
    Public Function GetElementValue(ByVal Path As String, Optional ByVal rootnode As XmlElement = Nothing, Optional ByVal defval As String = "") As String
        Dim ret As String = defval
        Dim lElement As XmlElement = GetFirstElement(Path, rootnode)
        If Not (lElement Is Nothing) Then
            Try
                ret = lElement.InnerText
            Catch
            End Try
        End If
        Return ret
    End Function

    ''' <summary>
    ''' liefert einen wert eines attributes zurück
    ''' </summary>
    ''' <param name="element">element aus dem der wert abgerufen wiord</param>
    ''' <param name="name">name des Elementes</param>
    ''' <param name="defvalue">default-wert</param>
    ''' <returns>den aktuellen wert, falls kein wert vorhanden ist den defvalue</returns>
    Public Shared Function GetAttributeValue(ByVal element As Xml.XmlElement, ByVal name As String, Optional ByVal defvalue As String = "") As String
        Dim ret As String = defvalue
        ' HasAttribute separates a missing attribute, which gives defvalue, from one that is
        ' present but empty, which gives "".
        If Not element Is Nothing AndAlso element.HasAttribute(name) Then
            ret = element.GetAttribute(name)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' liefert einen wert eines attributes zurück
    ''' </summary>
    ''' <param name="element">element aus dem der wert abgerufen wiord</param>
    ''' <param name="name">name des Elementes</param>
    ''' <param name="defvalue">default-wert</param>
    ''' <returns>den aktuellen wert, falls kein wert vorhanden ist den defvalue</returns>
    Public Shared Function GetAttributeValue(ByVal element As Xml.XmlElement, ByVal name As String, ByVal defvalue As Integer) As Integer
        Dim ret As Integer = defvalue
        Dim valuestr As String = ""
        valuestr = GetAttributeValue(element, name, "")
        ' A missing or empty attribute keeps defvalue, and so does text that Convert.ToInt32
        ' rejects, such as "12a" or a number beyond Int32.
        If (valuestr <> "") Then
            Try
                ret = Convert.ToInt32(valuestr)
            Catch
            End Try
        End If
        Return ret
    End Function

End Class
