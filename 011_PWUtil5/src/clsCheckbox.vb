' Converts between CheckBox states and stored values. A Short sets the check, the checked state
' maps to caller-chosen values (1 and 0 by default), and a named box is looked up in a control
' collection.
Imports System.Windows.Forms


Public Class clsCheckbox
    Public Shared Sub SetCheckbox(ByVal chk As CheckBox, ByVal value As Short)
        ' Any nonzero value, including -1, checks the box.
        chk.Checked = CBool(IIf(value <> 0, True, False))
    End Sub

    Public Shared Function GetCheckbox(ByVal chk As CheckBox, Optional ByVal truepart As Object = 1,
                                        Optional ByVal falsepart As Object = 0) As Object
        Return IIf(chk.Checked, truepart, falsepart)
    End Function

    Public Shared Function GetCheckboxObj(ByVal ctrls As Control.ControlCollection, ByVal name As String, Optional ByVal index As Long = -1) As CheckBox
        Dim oChk As CheckBox

        Try
            oChk = CType(clsControl.GetControl(ctrls, name, index), CheckBox)
        Catch ex As Exception
            ' A failed lookup or cast yields Nothing instead of an exception.
            oChk = Nothing
        End Try

        Return oChk
    End Function
End Class
