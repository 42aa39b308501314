' Finds controls by name among the direct children of one ControlCollection, optionally with a
' numeric suffix appended, and reads that suffix back from a control's name.
Option Explicit On
Option Strict On

Public Class clsControl

    Public Shared Function GetControl(ctrls As Control.ControlCollection, name As String, Optional index As Long = -1) As Object

        Dim ctrl As Control

        ' Str$ puts a leading space before non-negative numbers, which Trim$ removes, so "lbl"
        ' with index 3 searches for "lbl3".
        If index >= 0 Then name = name & Trim$(Str$(index))
        Try
            For Each ctrl In ctrls
                If ctrl.Name = name Then
                    Return ctrl
                End If
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing

    End Function

    Public Shared Function GetControlIndex(ctrl As Control) As Long

        Dim i As Long
        Dim retval As Long
        Dim n As String

        retval = -1
        n = ctrl.Name
        ' Walks back until the tail stops being numeric: for "txtName12", "e12" fails at position
        ' 7, so 12 is returned; a name with no trailing digits gives -1.
        For i = n.Length To 1 Step -1
            If Not IsNumeric(Mid$(n, CInt(i))) Then
                If i < n.Length Then retval = CLng(Mid$(n, CInt(i + 1)))
                Exit For
            End If
        Next i
        Return retval

    End Function

    Public Shared Function GetLabelObj(ctrls As Control.ControlCollection, name As String, Optional index As Long = -1) As Label

        Try
            Return DirectCast(GetControl(ctrls, name, index), Label)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Class
