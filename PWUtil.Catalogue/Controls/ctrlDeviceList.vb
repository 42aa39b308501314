Imports System.ComponentModel
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports PWUtil.Catalogue.Classes

Namespace Controls

    ''' <summary>
    ''' List of catalogue entries with a search box. The owner hands in the entries to show
    ''' (SetDeviceList); the search text narrows them further to entries whose name, vendor or group
    ''' contains it. In the catalogue administration each entry carries a check box for its mark.
    ''' </summary>
    Partial Public Class ctrlDeviceList

        Private Const CCOLUMNPREFIX As String = "Column"
        Private Const CCOLUMNWIDTHSUFFIX As String = "Width"
        Private Const CCOLUMNINDEXSUFFIX As String = "Index"

        Private m_Items As New List(Of clsCatalogueItem)
        Private m_Mode As enumCtrlMode = enumCtrlMode.catalogue
        ''' <summary>
        ''' Whether the user may change the marks in the catalogue administration.
        ''' </summary>
        Private m_Editable As Boolean = False
        ''' <summary>
        ''' Set while the list is refilled, so the list view's own events are not passed on.
        ''' </summary>
        Private m_Filling As Boolean = False
        Private m_SearchPanelVisible As Boolean = True

        Public Event ItemSelected As EventHandler
        Public Event ItemDblClicked As EventHandler
        Public Event ItemCheckedChanged As EventHandler
        Public Event ItemShowContextMenu As MouseEventHandler
        Public Event ItemCountChanged As EventHandler

        Public Sub New()
            MyBase.New()
            InitializeComponent()
            lvDevices.Sorter(0, SortOrder.Ascending)
        End Sub

#Region "Properties"

        ''' <summary>
        ''' Number of entries handed in by the owner.
        ''' </summary>
        Public ReadOnly Property AllItemCount() As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        ''' <summary>
        ''' Number of entries listed after the search filter.
        ''' </summary>
        Public ReadOnly Property ItemCount() As Integer
            Get
                Return lvDevices.Items.Count
            End Get
        End Property

        Public Property SearchPanelVisible() As Boolean
            Get
                Return m_SearchPanelVisible
            End Get
            Set(ByVal value As Boolean)
                m_SearchPanelVisible = value
                pnlSearch.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' The node of the selected entry, or Nothing. Setting selects the listed entry with the
        ''' same node Id; Nothing or a node not listed clears the selection.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property SelectedItem() As IQuaneVelCatalogueNode
            Get
                If lvDevices.SelectedItems.Count = 0 Then Return Nothing
                Return CType(lvDevices.SelectedItems(0).Tag, clsCatalogueItem).Node
            End Get
            Set(ByVal value As IQuaneVelCatalogueNode)
                Dim found As ListViewItem = Nothing
                If value IsNot Nothing Then
                    For Each item As ListViewItem In lvDevices.Items
                        If CType(item.Tag, clsCatalogueItem).Node.Id = value.Id Then
                            found = item
                            Exit For
                        End If
                    Next
                End If
                If found Is Nothing Then
                    lvDevices.SelectedItems.Clear()
                Else
                    found.Selected = True
                    found.Focused = True
                    If lvDevices.IsHandleCreated Then found.EnsureVisible()
                End If
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Shows the given entries (through the search filter). The selected node stays selected
        ''' when it is still listed; ItemSelected is raised once if the selection changed, and
        ''' ItemCountChanged when the number of listed entries changed.
        ''' </summary>
        Public Sub SetDeviceList(ByVal items As List(Of clsCatalogueItem))
            m_Items = If(items, New List(Of clsCatalogueItem))
            FillList()
        End Sub

        ''' <summary>
        ''' Clears the search text, so all handed-in entries are listed again.
        ''' </summary>
        Public Sub ResetFilter()
            txtSearch.Text = ""
        End Sub

        ''' <summary>
        ''' How the mode shows: check boxes for the marks only in the catalogue administration,
        ''' where editable decides whether the user may change them.
        ''' </summary>
        Public Sub SetMode(ByVal mode As enumCtrlMode, ByVal editable As Boolean)
            m_Mode = mode
            m_Editable = editable
            lvDevices.CheckBoxes = (mode = enumCtrlMode.catalogueadmin)
            FillList()
        End Sub

        ''' <summary>
        ''' Takes the texts of the search label and the column headers from the owner's language
        ''' helper, keyed like the helper keys its own controls; the design texts are the defaults.
        ''' </summary>
        Public Sub SetLanguage(ByVal language As clsControlLanguageHelper)
            lblSearch.Text = language.GetString(lblSearch.Name, "Suchen:")
            For Each col As ColumnHeader In lvDevices.Columns
                col.Text = language.GetString(lvDevices.Name & "_ColumnHeader" & col.Index.ToString, CStr(col.Tag))
            Next
        End Sub

        ''' <summary>
        ''' Stores width and display position of each column below the given key of
        ''' HKEY_CURRENT_USER.
        ''' </summary>
        Public Sub SaveLayout(ByVal regpath As String)
            For Each col As ColumnHeader In lvDevices.Columns
                clsRegistry.SaveSettingExt(regpath, "", CCOLUMNPREFIX & col.Index & CCOLUMNWIDTHSUFFIX, col.Width.ToString)
                clsRegistry.SaveSettingExt(regpath, "", CCOLUMNPREFIX & col.Index & CCOLUMNINDEXSUFFIX, col.DisplayIndex.ToString)
            Next
        End Sub

        ''' <summary>
        ''' Restores what SaveLayout stored; columns without stored values keep their layout.
        ''' </summary>
        Public Sub RestoreLayout(ByVal regpath As String)
            Dim width As Integer, index As Integer
            For Each col As ColumnHeader In lvDevices.Columns
                width = CInt(Val(clsRegistry.GetSettingExt(regpath, "", CCOLUMNPREFIX & col.Index & CCOLUMNWIDTHSUFFIX, col.Width.ToString)))
                If width > 0 Then col.Width = width
                index = CInt(Val(clsRegistry.GetSettingExt(regpath, "", CCOLUMNPREFIX & col.Index & CCOLUMNINDEXSUFFIX, col.DisplayIndex.ToString)))
                If index >= 0 And index < lvDevices.Columns.Count Then col.DisplayIndex = index
            Next
        End Sub

        Private Function MatchesSearch(ByVal node As IQuaneVelCatalogueNode, ByVal search As String) As Boolean
            If search = "" Then Return True
            For Each text As String In New String() {node.Name, node.Vendor, node.Group}
                If text IsNot Nothing AndAlso text.IndexOf(search, StringComparison.CurrentCultureIgnoreCase) >= 0 Then Return True
            Next
            Return False
        End Function

        Private Sub FillList()
            Dim selected As IQuaneVelCatalogueNode = SelectedItem
            Dim oldcount As Integer = lvDevices.Items.Count
            Dim search As String = txtSearch.Text.Trim
            Dim lvitem As ListViewItem
            Dim node As IQuaneVelCatalogueNode

            m_Filling = True
            Try
                lvDevices.BeginUpdate()
                lvDevices.SuspendLayout()
                lvDevices.Items.Clear()
                For Each catitem As clsCatalogueItem In m_Items
                    node = catitem.Node
                    If MatchesSearch(node, search) Then
                        lvitem = New ListViewItem(node.Name)
                        lvitem.SubItems.Add(node.Vendor)
                        lvitem.SubItems.Add(node.Group)
                        lvitem.SubItems.Add(node.DTMVersionDisplayString)
                        lvitem.SubItems.Add(node.DeviceTypeVersionDisplayString)
                        lvitem.Checked = catitem.Checked
                        lvitem.Tag = catitem
                        lvDevices.Items.Add(lvitem)
                    End If
                Next
                lvDevices.ResumeLayout(False)
                lvDevices.EndUpdate()
                SelectedItem = selected
            Finally
                m_Filling = False
            End Try

            If Not SelectedItem Is selected Then RaiseEvent ItemSelected(Me, EventArgs.Empty)
            If oldcount <> lvDevices.Items.Count Then RaiseEvent ItemCountChanged(Me, EventArgs.Empty)
        End Sub

#End Region

#Region "Events"

        Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSearch.TextChanged
            FillList()
        End Sub

        Private Sub lvDevices_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvDevices.SelectedIndexChanged
            If Not m_Filling Then RaiseEvent ItemSelected(Me, e)
        End Sub

        Private Sub lvDevices_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvDevices.DoubleClick
            RaiseEvent ItemDblClicked(Me, e)
        End Sub

        ''' <summary>
        ''' A right click asks the owner for a context menu, at a position relative to this control.
        ''' </summary>
        Private Sub lvDevices_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvDevices.MouseUp
            If e.Button = MouseButtons.Right Then
                Dim pt As Point = PointToClient(lvDevices.PointToScreen(e.Location))
                RaiseEvent ItemShowContextMenu(Me, New MouseEventArgs(e.Button, e.Clicks, pt.X, pt.Y, e.Delta))
            End If
        End Sub

        Private Sub lvDevices_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lvDevices.ItemCheck
            If Not m_Filling AndAlso Not m_Editable Then e.NewValue = e.CurrentValue
        End Sub

        Private Sub lvDevices_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles lvDevices.ItemChecked
            If m_Filling Then Exit Sub
            CType(e.Item.Tag, clsCatalogueItem).Checked = e.Item.Checked
            RaiseEvent ItemCheckedChanged(Me, EventArgs.Empty)
        End Sub

#End Region

    End Class

End Namespace
