' Puts clsDataItem entries into a ComboBox so each shown text carries an integer id, then selects
' by id and reads the selected id back; both lookups assume every item is a clsDataItem.
Option Explicit On
Option Strict On

Public Class clsComboBox

    Public Shared Sub AddComboItem(cmb As ComboBox, data As String, item As Long)

        Dim d1 As clsDataItem

        d1 = New clsDataItem(data, CInt(item))
        cmb.Items.Add(d1)

    End Sub

    Public Shared Function SetComboItemData(cmb As ComboBox, value As Long, Optional defindex As Long = 0, Optional setflag As Boolean = True) As Long

        Dim retval As Long = defindex
        Dim d1 As clsDataItem
        Dim RtnIndex As Long

        For RtnIndex = 0 To cmb.Items.Count - 1
            d1 = DirectCast(cmb.Items(CInt(RtnIndex)), clsDataItem)
            ' The first match wins: with ids 5 and 7 and value 7 the result is index 1; with no
            ' match defindex is returned and, if setflag is set, selected.
            If d1.Id = value Then
                retval = RtnIndex
                Exit For
            End If
        Next RtnIndex

        If (setflag) AndAlso (cmb.Items.Count > 0) Then cmb.SelectedIndex = CInt(retval)
        Return retval

    End Function

    Public Shared Function GetComboItemData(cmb As ComboBox) As Integer

        Dim retval As Integer
        Dim d1 As clsDataItem

        Try
            d1 = DirectCast(cmb.SelectedItem, clsDataItem)
            retval = d1.Id

        Catch ex As Exception
            retval = -1
        End Try
        Return retval

    End Function

End Class
