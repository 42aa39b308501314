' Collects file paths and deletes each of them when Dispose runs with disposing True. Add
' upper-cases the path and uses it as the Collection key, so a path added twice, in any letter
' case, is kept once, because On Error Resume Next swallows the duplicate-key error.
Imports PWUtil5

Namespace QuaneVel
Public Class clsTempFile
    Inherits clsPWBase

    Private FileCol As Collection

    Public Sub Add(ByVal file As String)
        file = UCase(file)
        On Error Resume Next
        FileCol.Add(file, file)
        On Error GoTo 0

    End Sub

    Public Sub New()
        FileCol = New Collection
    End Sub

    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        '# clsTempFile
        Dim bolResult As Boolean = False
        If disposing Then
            Try
                Dim i As Short
                With FileCol
                    ' The first Kill that fails ends the loop; the exception is shown, False is
                    ' returned and FileCol is kept, so the later files stay on disk.
                    For i = 1 To .Count
                        Kill(CStr(.Item(i)))
                    Next i
                End With
                bolResult = True
            Catch ex As Exception
                '# Error
                PWDebug.ShowException(ex)
            End Try
        Else
            bolResult = True
        End If
        If bolResult Then
            FileCol = Nothing
        End If

        Return bolResult
    End Function

End Class
End Namespace
