' Reads one element of a profile XML document into read-only fields, choosing which attributes to
' read by the element's tag name. ClassicMDIWindow, WindowNode and DockableWindow carry
' uniqueName, idSource, uiTyp and typInfo. DTMWindow, AddInWindow and PWPOWindow carry the last
' three plus a flag for their kind, and ProjNode carries only idSource and connected. Any failure
' while reading is swallowed, and ElementName then stays empty, so callers can use it to tell a
' parsed element from a failed one.
Imports QuaneVel
Imports System.Xml
Imports JALREFEN.Enumerations

Namespace QuaneVel
Friend Class clsProfileElement

    ''' <summary>
    ''' Written only after every attribute for the tag was read, so it stays empty on failure, while
    ''' fields set before the failing attribute keep their values.
    ''' </summary>
    Private m_ElementName As String = ""
    Private m_SourceId As String
    Private m_Connected As Boolean = False
    Private m_UITyp As QuaneVelEnumUserinterfaceType
    Private m_TypInfo As String
    Private m_UniqueName As String
    ''' <summary>
    ''' At most one of these three flags is set, each by its own tag; window nodes and project nodes
    ''' leave all three False.
    ''' </summary>
    Private m_IsAddIn As Boolean = False
    Private m_IsDTMWindow As Boolean = False
    Private m_IsPWPOWindow As Boolean = False


    Public Sub New(ByVal element As XmlElement)
        Try
            Select Case element.Name
                Case "ClassicMDIWindow"
                    m_UniqueName = element.Attributes("uniqueName").Value
                    m_SourceId = element.Attributes("idSource").Value
                    ' CType converts the attribute text to the enum through its number, so "2"
                    ' works, but a non-numeric value throws and ends parsing.
                    m_UITyp = CType(element.Attributes("uiTyp").Value, QuaneVelEnumUserinterfaceType)
                    m_TypInfo = element.Attributes("typInfo").Value
                Case "WindowNode"
                    m_UniqueName = element.Attributes("uniqueName").Value
                    m_SourceId = element.Attributes("idSource").Value
                    m_UITyp = CType(element.Attributes("uiTyp").Value, QuaneVelEnumUserinterfaceType)
                    m_TypInfo = element.Attributes("typInfo").Value
                Case "DockableWindow"
                    m_UniqueName = element.Attributes("uniqueName").Value
                    m_SourceId = element.Attributes("idSource").Value
                    m_UITyp = CType(element.Attributes("uiTyp").Value, QuaneVelEnumUserinterfaceType)
                    m_TypInfo = element.Attributes("typInfo").Value
                Case "ProjNode"
                    ' True only for the exact text "1"; values such as "true" or "yes" give False.
                    m_Connected = (element.Attributes("connected").Value = "1")
                    m_SourceId = element.Attributes("idSource").Value
                Case "DTMWindow"
                    m_SourceId = element.Attributes("idSource").Value
                    m_UITyp = CType(element.Attributes("uiTyp").Value, QuaneVelEnumUserinterfaceType)
                    m_TypInfo = element.Attributes("typInfo").Value
                    m_IsDTMWindow = True
                Case "AddInWindow"
                    m_SourceId = element.Attributes("idSource").Value
                    m_UITyp = CType(element.Attributes("uiTyp").Value, QuaneVelEnumUserinterfaceType)
                    m_TypInfo = element.Attributes("typInfo").Value
                    m_IsAddIn = True
                Case "PWPOWindow"
                    m_SourceId = element.Attributes("idSource").Value
                    m_UITyp = CType(element.Attributes("uiTyp").Value, QuaneVelEnumUserinterfaceType)
                    m_TypInfo = element.Attributes("typInfo").Value
                    m_IsPWPOWindow = True
            End Select
            ' Also reached for unknown tag names, which then get a name but no other data; an
            ' attribute missing from a known tag makes .Value throw on Nothing and skips this
            ' line.
            m_ElementName = element.Name
        Catch ex As Exception
        End Try
    End Sub

    Public ReadOnly Property ElementName() As String
        Get
            ElementName = m_ElementName
        End Get
    End Property

    Public ReadOnly Property SourceId() As String
        Get
            SourceId = m_SourceId
        End Get
    End Property

    Public ReadOnly Property Connected() As Boolean
        Get
            Connected = m_Connected
        End Get
    End Property

    Public ReadOnly Property UITyp() As QuaneVelEnumUserinterfaceType
        Get
            UITyp = m_UITyp
        End Get
    End Property

    Public ReadOnly Property TypInfo() As String
        Get
            TypInfo = m_TypInfo
        End Get
    End Property

    Public ReadOnly Property UniqueName() As String
        Get
            UniqueName = m_UniqueName
        End Get
    End Property

    Public ReadOnly Property IsAddIn() As Boolean
        Get
            IsAddIn = m_IsAddIn
        End Get
    End Property

    Public ReadOnly Property IsDTMWindow() As Boolean
        Get
            IsDTMWindow = m_IsDTMWindow
        End Get
    End Property

    Public ReadOnly Property IsPWPOWindow() As Boolean
        Get
            IsPWPOWindow = m_IsPWPOWindow
        End Get
    End Property

End Class
End Namespace
