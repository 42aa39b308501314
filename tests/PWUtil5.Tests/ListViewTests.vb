Imports System.Windows.Forms

Public Class ListViewTests

    <Fact>
    Public Sub ADescendingSortStaysDescendingWhenTheListIsRefilled()
        Using lv As New ctrlListView()
            lv.View = View.Details
            lv.Columns.Add("Name")
            lv.CreateControl()
            ' As the catalogue's device list: sorted by name, then a click on the header turns the order.
            lv.Sorter(0, SortOrder.Ascending)
            lv.Sorter(0)

            lv.SuspendLayout()
            For Each name As String In {"Beta", "Alpha", "Gamma"}
                lv.Items.Add(name)
            Next
            lv.ResumeLayout(False)

            Assert.Equal({"Gamma", "Beta", "Alpha"}, lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        End Using
    End Sub

End Class
