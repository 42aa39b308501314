''' <summary>
''' Stores clsDataItem entries (text, numeric id, optional tag) in a Windows Forms ListBox and maps
''' between ids and the selection. SetListItemData scans items in order for the first id equal to
''' value, selects that position or defindex when none matches, and returns it; selecting is skipped
''' when setflag is False or the list is empty. GetListItemData returns the selected item's id and
''' tag, or -1 when no item is selected, leaving tag unchanged.
''' </summary>
Public Class clsListBox

    Public Shared Sub AddListItem(ByVal lst As System.Windows.Forms.ListBox, ByVal data As String, _
                                  ByVal item As Long, Optional ByVal tag As Object = Nothing)
        lst.Items.Add(New PWUtil5.clsDataItem(data, item, tag))
    End Sub

    Public Shared Function SetListItemData(ByVal lst As System.Windows.Forms.ListBox, ByVal value As Long, Optional ByVal defindex As Long = 0, Optional ByVal setflag As Boolean = True) As Long
        Dim i As Long
        Dim res As Long
        Dim ds As PWUtil5.clsDataItem
        res = defindex
        For i = 0 To lst.Items.Count - 1
            ds = lst.Items(i)
            If ds.Id = value Then
                res = i
                Exit For
            End If
        Next
        If setflag Then If lst.Items.Count > 0 Then lst.SelectedIndex = res
        SetListItemData = res

    End Function

    Public Shared Function GetListItemData(ByVal cmb As System.Windows.Forms.ListBox, Optional ByRef tag As Object = Nothing) As Long
        Dim cmb_i As PWUtil5.clsDataItem

        Try
            cmb_i = cmb.SelectedItem
            tag = cmb_i.tag

            '**********************************************************
            '* Beschreibung:     Enumeratornummer des selektierten Eintrags liefern
            '*
            '* Returnwerte:      result=Number des Eintrags
            '**********************************************************
            GetListItemData = cmb_i.id
        Catch e As Exception
            GetListItemData = -1
        End Try
    End Function


End Class
