Namespace Controls

    Partial Class ctrlDeviceList
        Inherits System.Windows.Forms.UserControl

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If components IsNot Nothing Then components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents pnlSearch As System.Windows.Forms.Panel
        Friend WithEvents lblSearch As System.Windows.Forms.Label
        Friend WithEvents txtSearch As System.Windows.Forms.TextBox
        Friend WithEvents lvDevices As PWUtil5.ctrlListView
        Friend WithEvents colName As System.Windows.Forms.ColumnHeader
        Friend WithEvents colVendor As System.Windows.Forms.ColumnHeader
        Friend WithEvents colGroup As System.Windows.Forms.ColumnHeader
        Friend WithEvents colDtmVersion As System.Windows.Forms.ColumnHeader
        Friend WithEvents colDeviceVersion As System.Windows.Forms.ColumnHeader

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.pnlSearch = New System.Windows.Forms.Panel
            Me.lblSearch = New System.Windows.Forms.Label
            Me.txtSearch = New System.Windows.Forms.TextBox
            Me.lvDevices = New PWUtil5.ctrlListView
            Me.colName = New System.Windows.Forms.ColumnHeader
            Me.colVendor = New System.Windows.Forms.ColumnHeader
            Me.colGroup = New System.Windows.Forms.ColumnHeader
            Me.colDtmVersion = New System.Windows.Forms.ColumnHeader
            Me.colDeviceVersion = New System.Windows.Forms.ColumnHeader
            Me.pnlSearch.SuspendLayout()
            Me.SuspendLayout()
            '
            'pnlSearch
            '
            Me.pnlSearch.Controls.Add(Me.txtSearch)
            Me.pnlSearch.Controls.Add(Me.lblSearch)
            Me.pnlSearch.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlSearch.Location = New System.Drawing.Point(0, 0)
            Me.pnlSearch.Name = "pnlSearch"
            Me.pnlSearch.Size = New System.Drawing.Size(400, 26)
            Me.pnlSearch.TabIndex = 0
            '
            'lblSearch
            '
            Me.lblSearch.AutoSize = True
            Me.lblSearch.Location = New System.Drawing.Point(3, 6)
            Me.lblSearch.Name = "lblSearch"
            Me.lblSearch.Size = New System.Drawing.Size(44, 13)
            Me.lblSearch.TabIndex = 0
            Me.lblSearch.Text = "Suchen:"
            '
            'txtSearch
            '
            Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtSearch.Location = New System.Drawing.Point(60, 3)
            Me.txtSearch.Name = "txtSearch"
            Me.txtSearch.Size = New System.Drawing.Size(337, 20)
            Me.txtSearch.TabIndex = 1
            '
            'lvDevices
            '
            Me.lvDevices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colVendor, Me.colGroup, Me.colDtmVersion, Me.colDeviceVersion})
            Me.lvDevices.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lvDevices.AllowColumnReorder = True
            Me.lvDevices.FullRowSelect = True
            Me.lvDevices.HideSelection = False
            Me.lvDevices.MultiSelect = False
            Me.lvDevices.Location = New System.Drawing.Point(0, 26)
            Me.lvDevices.Name = "lvDevices"
            Me.lvDevices.Size = New System.Drawing.Size(400, 274)
            Me.lvDevices.TabIndex = 1
            Me.lvDevices.UseCompatibleStateImageBehavior = False
            Me.lvDevices.View = System.Windows.Forms.View.Details
            '
            'colName
            '
            Me.colName.Text = "Name"
            Me.colName.Tag = "Name"
            Me.colName.Width = 160
            '
            'colVendor
            '
            Me.colVendor.Text = "Hersteller"
            Me.colVendor.Tag = "Hersteller"
            Me.colVendor.Width = 100
            '
            'colGroup
            '
            Me.colGroup.Text = "Gruppe"
            Me.colGroup.Tag = "Gruppe"
            Me.colGroup.Width = 100
            '
            'colDtmVersion
            '
            Me.colDtmVersion.Text = "DTM Version"
            Me.colDtmVersion.Tag = "DTM Version"
            Me.colDtmVersion.Width = 100
            '
            'colDeviceVersion
            '
            Me.colDeviceVersion.Text = "Geräteversion"
            Me.colDeviceVersion.Tag = "Geräteversion"
            Me.colDeviceVersion.Width = 100
            '
            'ctrlDeviceList
            '
            Me.Controls.Add(Me.lvDevices)
            Me.Controls.Add(Me.pnlSearch)
            Me.Name = "ctrlDeviceList"
            Me.Size = New System.Drawing.Size(400, 300)
            Me.pnlSearch.ResumeLayout(False)
            Me.pnlSearch.PerformLayout()
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
