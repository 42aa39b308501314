''' <summary>
''' Checks that GetInformation queries the default namespace under prefix x, reads the last path
''' step as an attribute, and returns the passed default for a missing attribute or element.
''' </summary>
Public Class XmlTests

    <Fact>
    Public Sub TheDefaultNamespaceIsQueriedUnderPrefixXAndAMissingAttributeGivesTheDefault()
        Dim xml As New clsXml()
        xml.XmlStream = "<profiles xmlns=""urn:quanevel:profile""><profile name=""Standard"" type=""1""/></profiles>"

        Assert.Equal("Standard", xml.GetInformation("x:profiles/x:profile/name"))
        Assert.Equal("?", xml.GetInformation("x:profiles/x:profile/owner", Nothing, "?"))
        Assert.Equal("?", xml.GetInformation("x:profiles/x:missing/name", Nothing, "?"))
    End Sub

End Class
