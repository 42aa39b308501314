''' <summary>
''' Produces new GUID strings in upper case, wrapped in braces unless removebraces is True, and
''' strips one leading "{" and one trailing "}" from an id, leaving an empty id unchanged.
''' </summary>
Public Class clsGuid

    Public Shared Function GetGuid(Optional ByVal removebraces As Boolean = False) As String

        If Not removebraces Then
            Return "{" & UCase$(System.Guid.NewGuid.ToString) & "}"
        Else
            Return UCase$(System.Guid.NewGuid.ToString)
        End If

    End Function

    Public Shared Function RemoveBraces(ByVal id As String) As String
        Dim ret As String
        ret = id
        If ret <> "" Then
            If Left(ret, 1) = "{" Then ret = Mid(ret, 2)
            If Right(ret, 1) = "}" Then ret = Left(ret, ret.Length - 1)
        End If
        Return ret
    End Function

End Class
