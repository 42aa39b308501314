' Adds an extension that returns the text of an enum value's DescriptionAttribute, or the value's
' name when no such attribute exists.
Imports System.ComponentModel
Imports System.Reflection

Public Module EnumExtension

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetDescription(ByVal value As [Enum]) As String


        Dim sReturn As String = ""
        ' The field lookup works only when ToString gives a single defined member name. An
        ' undefined value such as 99 gives "99", which has no field.
        Dim fi As FieldInfo = value.GetType().GetField(value.ToString())


        Dim attr As DescriptionAttribute = _
            TryCast(System.Attribute.GetCustomAttribute(fi, GetType(DescriptionAttribute)), DescriptionAttribute)

        If (attr Is Nothing) Then
            sReturn = value.ToString()
        Else
            sReturn = attr.Description
        End If

        Return sReturn
    End Function

End Module
