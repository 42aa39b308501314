' Converts the catalog scanner choice between a Boolean and the text stored in the registry: True
' is written as "EXTERNAL" and False as "INTERNAL". The base constructor receives the parameter's
' names and a default of False.
Namespace QuaneVel
Class clsProgramParameterUseExternalCatalogScanner
    Inherits clsProgramParameter


    Sub New()
        MyBase.New("CatalogScanner", False, "UseExternalCatalogScanner", "useExternalCatalogScanner")
     
    End Sub

    Protected Overrides Function ConvertFromRegistryFormat(regvalue As String) As Object

        Dim internVar As String
        'convert to intern file applicable format
        internVar = regvalue.ToUpper()
        If internVar = "EXTERNAL" Then
            Return True
        Else
            Return False
        End If

    End Function

    Protected Overrides Function ConvertToRegistryFormat(value As Object) As String 'convert intern parameter to registry format
        If CBool(value) Then
            Return "EXTERNAL"
        Else
            Return "INTERNAL"
        End If
    End Function
End Class
End Namespace
