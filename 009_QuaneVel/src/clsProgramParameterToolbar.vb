' Each instance is one ShowToolbar program parameter for a single toolbar; all instances share the
' same element and attribute names, and the toolbar name given to the constructor tells them apart
' in the XML.
Namespace QuaneVel
Friend Class clsProgramParameterToolbar
    Inherits clsProgramParameter

    Private m_ToolbarName As String = ""

    Public Sub New(ByVal toolbarname As String)
        MyBase.New("ShowToolbar", True, "ShowToolbar", _
            "showToolbar")
        m_ToolbarName = toolbarname
    End Sub

    Public ReadOnly Property ToolbarName() As String
        Get
            ToolbarName = m_ToolbarName
        End Get
    End Property

    Friend Overrides Function GetXmlFragment() As String
        ' For toolbar "Main" this yields <E name="Main" A="v"/>, where E and A are the base's
        ' element and attribute names and v is Me.ToString.
        GetXmlFragment = "<" & m_XmlElementName & " name=" & """" & m_ToolbarName & """" & " " & m_XmlAttributeName & "=" & """" & Me.ToString & """" & "/>"
    End Function
End Class
End Namespace
