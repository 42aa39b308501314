Partial Class ctrlDeviceCatalogue

    'Das Formular überschreibt den Löschvorgang der Basisklasse und bereinigt die Komponentenliste.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        m_Language = Nothing
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkOnlyCompatibleDevices As System.Windows.Forms.CheckBox
    Friend WithEvents pnlList As System.Windows.Forms.Panel
    Friend WithEvents ctrlDeviceList As PWUtil.Catalogue.Controls.ctrlDeviceList
    Friend WithEvents imgTree As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TabPageCompany As Crownwood.DotNetMagic.Controls.TabPage
    Public WithEvents treeCompany As System.Windows.Forms.TreeView
    Friend WithEvents TabPageGroup As Crownwood.DotNetMagic.Controls.TabPage
    Public WithEvents treeGroup As System.Windows.Forms.TreeView
    Friend WithEvents TabPageTyp As Crownwood.DotNetMagic.Controls.TabPage
    Public WithEvents treeTyp As System.Windows.Forms.TreeView
    Friend WithEvents TabPageProtocol As Crownwood.DotNetMagic.Controls.TabPage
    Public WithEvents treeProtocoll As System.Windows.Forms.TreeView
    Public WithEvents pnlButtons As System.Windows.Forms.Panel
    Public WithEvents btOk As System.Windows.Forms.Button
    Public WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents pnlAll As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents splitVertical As System.Windows.Forms.Splitter
    Friend WithEvents pnlDetails As System.Windows.Forms.Panel
    Friend WithEvents TitleBar1 As Crownwood.DotNetMagic.Controls.TitleBar
    Friend WithEvents pnlTree As System.Windows.Forms.Panel
    Friend WithEvents pnlDesc As System.Windows.Forms.Panel
    Friend WithEvents pnlShowHidden As System.Windows.Forms.Panel
    Friend WithEvents pnlTab As System.Windows.Forms.Panel
    Public WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents chkShowHidden As System.Windows.Forms.CheckBox
    Friend WithEvents tabSort As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents pnlModule As System.Windows.Forms.Panel
    Public WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents pnlShowTreeView As System.Windows.Forms.Panel
    Public WithEvents lblModule As System.Windows.Forms.Label
    Friend WithEvents btCheck As System.Windows.Forms.Button
    Friend WithEvents btUncheck As System.Windows.Forms.Button
    Friend WithEvents btCheckAll As System.Windows.Forms.Button
    Friend WithEvents btUncheckAll As System.Windows.Forms.Button
    Friend WithEvents imgShowTreeView As System.Windows.Forms.ImageList
    Public WithEvents btShowTreeView As System.Windows.Forms.Button

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Sie kann mit dem Windows Form-Designer modifiziert werden. Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlDeviceCatalogue))
        Me.imgTree = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabPageCompany = New Crownwood.DotNetMagic.Controls.TabPage
        Me.treeCompany = New System.Windows.Forms.TreeView
        Me.TabPageGroup = New Crownwood.DotNetMagic.Controls.TabPage
        Me.treeGroup = New System.Windows.Forms.TreeView
        Me.TabPageTyp = New Crownwood.DotNetMagic.Controls.TabPage
        Me.treeTyp = New System.Windows.Forms.TreeView
        Me.TabPageProtocol = New Crownwood.DotNetMagic.Controls.TabPage
        Me.treeProtocoll = New System.Windows.Forms.TreeView
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btOk = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.pnlAll = New System.Windows.Forms.Panel
        Me.pnlDetails = New System.Windows.Forms.Panel
        Me.pnlList = New System.Windows.Forms.Panel
        Me.lblPath = New System.Windows.Forms.Label
        Me.pnlModule = New System.Windows.Forms.Panel
        Me.btUncheckAll = New System.Windows.Forms.Button
        Me.btCheckAll = New System.Windows.Forms.Button
        Me.btUncheck = New System.Windows.Forms.Button
        Me.btCheck = New System.Windows.Forms.Button
        Me.lblModule = New System.Windows.Forms.Label
        Me.pnlShowTreeView = New System.Windows.Forms.Panel
        Me.btShowTreeView = New System.Windows.Forms.Button
        Me.imgShowTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.splitVertical = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.pnlTree = New System.Windows.Forms.Panel
        Me.pnlTab = New System.Windows.Forms.Panel
        Me.tabSort = New Crownwood.DotNetMagic.Controls.TabControl
        Me.pnlShowHidden = New System.Windows.Forms.Panel
        Me.chkOnlyCompatibleDevices = New System.Windows.Forms.CheckBox
        Me.chkShowHidden = New System.Windows.Forms.CheckBox
        Me.pnlDesc = New System.Windows.Forms.Panel
        Me.lblDesc = New System.Windows.Forms.Label
        Me.TitleBar1 = New Crownwood.DotNetMagic.Controls.TitleBar
        Me.ctrlDeviceList = New PWUtil.Catalogue.Controls.ctrlDeviceList
        Me.TabPageCompany.SuspendLayout()
        Me.TabPageGroup.SuspendLayout()
        Me.TabPageTyp.SuspendLayout()
        Me.TabPageProtocol.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlAll.SuspendLayout()
        Me.pnlDetails.SuspendLayout()
        Me.pnlList.SuspendLayout()
        Me.pnlModule.SuspendLayout()
        Me.pnlShowTreeView.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlTree.SuspendLayout()
        Me.pnlTab.SuspendLayout()
        Me.tabSort.SuspendLayout()
        Me.pnlShowHidden.SuspendLayout()
        Me.pnlDesc.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgTree
        '
        Me.imgTree.ImageStream = CType(resources.GetObject("imgTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTree.TransparentColor = System.Drawing.Color.Transparent
        Me.imgTree.Images.SetKeyName(0, "")
        Me.imgTree.Images.SetKeyName(1, "")
        Me.imgTree.Images.SetKeyName(2, "")
        Me.imgTree.Images.SetKeyName(3, "")
        Me.imgTree.Images.SetKeyName(4, "")
        Me.imgTree.Images.SetKeyName(5, "")
        Me.imgTree.Images.SetKeyName(6, "")
        '
        'TabPageCompany
        '
        Me.TabPageCompany.Controls.Add(Me.treeCompany)
        Me.TabPageCompany.InactiveBackColor = System.Drawing.Color.Empty
        Me.TabPageCompany.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TabPageCompany.InactiveTextColor = System.Drawing.Color.Empty
        Me.TabPageCompany.Location = New System.Drawing.Point(1, 1)
        Me.TabPageCompany.Name = "TabPageCompany"
        Me.TabPageCompany.SelectBackColor = System.Drawing.SystemColors.Window
        Me.TabPageCompany.SelectTextBackColor = System.Drawing.SystemColors.Window
        Me.TabPageCompany.SelectTextColor = System.Drawing.Color.Empty
        Me.TabPageCompany.Size = New System.Drawing.Size(218, 167)
        Me.TabPageCompany.TabIndex = 1
        Me.TabPageCompany.Title = "Hersteller"
        Me.ToolTip.SetToolTip(Me.TabPageCompany, "Page")
        Me.TabPageCompany.ToolTip = "Page"
        '
        'treeCompany
        '
        Me.treeCompany.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeCompany.HideSelection = False
        Me.treeCompany.ImageIndex = 0
        Me.treeCompany.ImageList = Me.imgTree
        Me.treeCompany.Location = New System.Drawing.Point(0, 0)
        Me.treeCompany.Name = "treeCompany"
        Me.treeCompany.SelectedImageIndex = 0
        Me.treeCompany.Size = New System.Drawing.Size(218, 167)
        Me.treeCompany.TabIndex = 2
        '
        'TabPageGroup
        '
        Me.TabPageGroup.Controls.Add(Me.treeGroup)
        Me.TabPageGroup.InactiveBackColor = System.Drawing.Color.Empty
        Me.TabPageGroup.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TabPageGroup.InactiveTextColor = System.Drawing.Color.Empty
        Me.TabPageGroup.Location = New System.Drawing.Point(1, 1)
        Me.TabPageGroup.Name = "TabPageGroup"
        Me.TabPageGroup.SelectBackColor = System.Drawing.SystemColors.Window
        Me.TabPageGroup.Selected = False
        Me.TabPageGroup.SelectTextBackColor = System.Drawing.SystemColors.Window
        Me.TabPageGroup.SelectTextColor = System.Drawing.Color.Empty
        Me.TabPageGroup.Size = New System.Drawing.Size(218, 167)
        Me.TabPageGroup.TabIndex = 3
        Me.TabPageGroup.Title = "Gruppe"
        Me.ToolTip.SetToolTip(Me.TabPageGroup, "Page")
        Me.TabPageGroup.ToolTip = "Page"
        '
        'treeGroup
        '
        Me.treeGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeGroup.HideSelection = False
        Me.treeGroup.ImageIndex = 0
        Me.treeGroup.ImageList = Me.imgTree
        Me.treeGroup.Location = New System.Drawing.Point(0, 0)
        Me.treeGroup.Name = "treeGroup"
        Me.treeGroup.SelectedImageIndex = 0
        Me.treeGroup.Size = New System.Drawing.Size(218, 167)
        Me.treeGroup.TabIndex = 4
        '
        'TabPageTyp
        '
        Me.TabPageTyp.Controls.Add(Me.treeTyp)
        Me.TabPageTyp.InactiveBackColor = System.Drawing.Color.Empty
        Me.TabPageTyp.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TabPageTyp.InactiveTextColor = System.Drawing.Color.Empty
        Me.TabPageTyp.Location = New System.Drawing.Point(1, 1)
        Me.TabPageTyp.Name = "TabPageTyp"
        Me.TabPageTyp.SelectBackColor = System.Drawing.SystemColors.Window
        Me.TabPageTyp.Selected = False
        Me.TabPageTyp.SelectTextBackColor = System.Drawing.SystemColors.Window
        Me.TabPageTyp.SelectTextColor = System.Drawing.Color.Empty
        Me.TabPageTyp.Size = New System.Drawing.Size(218, 167)
        Me.TabPageTyp.TabIndex = 5
        Me.TabPageTyp.Title = "Typ"
        Me.ToolTip.SetToolTip(Me.TabPageTyp, "Page")
        Me.TabPageTyp.ToolTip = "Page"
        '
        'treeTyp
        '
        Me.treeTyp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeTyp.FullRowSelect = True
        Me.treeTyp.HideSelection = False
        Me.treeTyp.ImageIndex = 0
        Me.treeTyp.ImageList = Me.imgTree
        Me.treeTyp.Location = New System.Drawing.Point(0, 0)
        Me.treeTyp.Name = "treeTyp"
        Me.treeTyp.SelectedImageIndex = 0
        Me.treeTyp.Size = New System.Drawing.Size(218, 167)
        Me.treeTyp.TabIndex = 6
        '
        'TabPageProtocol
        '
        Me.TabPageProtocol.Controls.Add(Me.treeProtocoll)
        Me.TabPageProtocol.InactiveBackColor = System.Drawing.Color.Empty
        Me.TabPageProtocol.InactiveTextBackColor = System.Drawing.Color.Empty
        Me.TabPageProtocol.InactiveTextColor = System.Drawing.Color.Empty
        Me.TabPageProtocol.Location = New System.Drawing.Point(1, 1)
        Me.TabPageProtocol.Name = "TabPageProtocol"
        Me.TabPageProtocol.SelectBackColor = System.Drawing.SystemColors.Window
        Me.TabPageProtocol.Selected = False
        Me.TabPageProtocol.SelectTextBackColor = System.Drawing.SystemColors.Window
        Me.TabPageProtocol.SelectTextColor = System.Drawing.Color.Empty
        Me.TabPageProtocol.Size = New System.Drawing.Size(218, 167)
        Me.TabPageProtocol.TabIndex = 7
        Me.TabPageProtocol.Title = "Protokoll"
        Me.ToolTip.SetToolTip(Me.TabPageProtocol, "Page")
        Me.TabPageProtocol.ToolTip = "Page"
        '
        'treeProtocoll
        '
        Me.treeProtocoll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeProtocoll.HideSelection = False
        Me.treeProtocoll.ImageIndex = 0
        Me.treeProtocoll.ImageList = Me.imgTree
        Me.treeProtocoll.Location = New System.Drawing.Point(0, 0)
        Me.treeProtocoll.Name = "treeProtocoll"
        Me.treeProtocoll.SelectedImageIndex = 0
        Me.treeProtocoll.Size = New System.Drawing.Size(218, 167)
        Me.treeProtocoll.TabIndex = 8
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.SystemColors.Control
        Me.pnlButtons.Controls.Add(Me.btOk)
        Me.pnlButtons.Controls.Add(Me.btCancel)
        Me.pnlButtons.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlButtons.Location = New System.Drawing.Point(0, 294)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlButtons.Size = New System.Drawing.Size(728, 34)
        Me.pnlButtons.TabIndex = 100
        '
        'btOk
        '
        Me.btOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOk.BackColor = System.Drawing.SystemColors.Control
        Me.btOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btOk.Location = New System.Drawing.Point(554, 6)
        Me.btOk.Name = "btOk"
        Me.btOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btOk.Size = New System.Drawing.Size(80, 22)
        Me.btOk.TabIndex = 15
        Me.btOk.Text = "OK"
        Me.btOk.UseVisualStyleBackColor = False
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btCancel.Location = New System.Drawing.Point(642, 6)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btCancel.Size = New System.Drawing.Size(80, 22)
        Me.btCancel.TabIndex = 16
        Me.btCancel.Text = "Abbruch"
        Me.btCancel.UseVisualStyleBackColor = False
        '
        'pnlAll
        '
        Me.pnlAll.Controls.Add(Me.pnlDetails)
        Me.pnlAll.Controls.Add(Me.splitVertical)
        Me.pnlAll.Controls.Add(Me.pnlLeft)
        Me.pnlAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAll.Location = New System.Drawing.Point(0, 0)
        Me.pnlAll.Name = "pnlAll"
        Me.pnlAll.Size = New System.Drawing.Size(728, 294)
        Me.pnlAll.TabIndex = 4
        '
        'pnlDetails
        '
        Me.pnlDetails.Controls.Add(Me.pnlList)
        Me.pnlDetails.Controls.Add(Me.lblPath)
        Me.pnlDetails.Controls.Add(Me.pnlModule)
        Me.pnlDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDetails.Location = New System.Drawing.Point(244, 0)
        Me.pnlDetails.Name = "pnlDetails"
        Me.pnlDetails.Size = New System.Drawing.Size(484, 294)
        Me.pnlDetails.TabIndex = 5
        '
        'pnlList
        '
        Me.pnlList.Controls.Add(Me.ctrlDeviceList)
        Me.pnlList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlList.Location = New System.Drawing.Point(0, 19)
        Me.pnlList.Name = "pnlList"
        Me.pnlList.Size = New System.Drawing.Size(484, 219)
        Me.pnlList.TabIndex = 12
        '
        'lblPath
        '
        Me.lblPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPath.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPath.Location = New System.Drawing.Point(0, 0)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPath.Size = New System.Drawing.Size(484, 19)
        Me.lblPath.TabIndex = 7
        Me.lblPath.Tag = "NOLANG"
        Me.lblPath.UseMnemonic = False
        '
        'pnlModule
        '
        Me.pnlModule.Controls.Add(Me.btUncheckAll)
        Me.pnlModule.Controls.Add(Me.btCheckAll)
        Me.pnlModule.Controls.Add(Me.btUncheck)
        Me.pnlModule.Controls.Add(Me.btCheck)
        Me.pnlModule.Controls.Add(Me.lblModule)
        Me.pnlModule.Controls.Add(Me.pnlShowTreeView)
        Me.pnlModule.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlModule.Location = New System.Drawing.Point(0, 238)
        Me.pnlModule.Name = "pnlModule"
        Me.pnlModule.Size = New System.Drawing.Size(484, 56)
        Me.pnlModule.TabIndex = 11
        '
        'btUncheckAll
        '
        Me.btUncheckAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btUncheckAll.Location = New System.Drawing.Point(360, 4)
        Me.btUncheckAll.Name = "btUncheckAll"
        Me.btUncheckAll.Size = New System.Drawing.Size(112, 22)
        Me.btUncheckAll.TabIndex = 14
        Me.btUncheckAll.Text = "&Kein Gerat"
        '
        'btCheckAll
        '
        Me.btCheckAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCheckAll.Location = New System.Drawing.Point(240, 4)
        Me.btCheckAll.Name = "btCheckAll"
        Me.btCheckAll.Size = New System.Drawing.Size(112, 22)
        Me.btCheckAll.TabIndex = 13
        Me.btCheckAll.Text = "&Alle Gerate"
        '
        'btUncheck
        '
        Me.btUncheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btUncheck.Location = New System.Drawing.Point(133, 4)
        Me.btUncheck.Name = "btUncheck"
        Me.btUncheck.Size = New System.Drawing.Size(90, 22)
        Me.btUncheck.TabIndex = 12
        Me.btUncheck.Text = "&Entfernen"
        '
        'btCheck
        '
        Me.btCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCheck.Location = New System.Drawing.Point(35, 4)
        Me.btCheck.Name = "btCheck"
        Me.btCheck.Size = New System.Drawing.Size(90, 22)
        Me.btCheck.TabIndex = 11
        Me.btCheck.Text = "H&inzufugen"
        '
        'lblModule
        '
        Me.lblModule.BackColor = System.Drawing.SystemColors.Info
        Me.lblModule.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblModule.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblModule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblModule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblModule.Location = New System.Drawing.Point(24, 0)
        Me.lblModule.Name = "lblModule"
        Me.lblModule.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblModule.Size = New System.Drawing.Size(460, 56)
        Me.lblModule.TabIndex = 12
        Me.lblModule.Tag = "NOLANG"
        Me.lblModule.UseMnemonic = False
        '
        'pnlShowTreeView
        '
        Me.pnlShowTreeView.Controls.Add(Me.btShowTreeView)
        Me.pnlShowTreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlShowTreeView.Location = New System.Drawing.Point(0, 0)
        Me.pnlShowTreeView.Name = "pnlShowTreeView"
        Me.pnlShowTreeView.Size = New System.Drawing.Size(24, 56)
        Me.pnlShowTreeView.TabIndex = 17
        '
        'btShowTreeView
        '
        Me.btShowTreeView.BackColor = System.Drawing.SystemColors.Control
        Me.btShowTreeView.Cursor = System.Windows.Forms.Cursors.Default
        Me.btShowTreeView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btShowTreeView.ImageIndex = 0
        Me.btShowTreeView.ImageList = Me.imgShowTreeView
        Me.btShowTreeView.Location = New System.Drawing.Point(0, 4)
        Me.btShowTreeView.Name = "btShowTreeView"
        Me.btShowTreeView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btShowTreeView.Size = New System.Drawing.Size(22, 22)
        Me.btShowTreeView.TabIndex = 18
        Me.btShowTreeView.TabStop = False
        Me.btShowTreeView.UseVisualStyleBackColor = False
        '
        'imgShowTreeView
        '
        Me.imgShowTreeView.ImageStream = CType(resources.GetObject("imgShowTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgShowTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.imgShowTreeView.Images.SetKeyName(0, "")
        Me.imgShowTreeView.Images.SetKeyName(1, "")
        '
        'splitVertical
        '
        Me.splitVertical.Location = New System.Drawing.Point(240, 0)
        Me.splitVertical.Name = "splitVertical"
        Me.splitVertical.Size = New System.Drawing.Size(4, 294)
        Me.splitVertical.TabIndex = 19
        Me.splitVertical.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.pnlTree)
        Me.pnlLeft.Controls.Add(Me.TitleBar1)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(240, 294)
        Me.pnlLeft.TabIndex = 21
        '
        'pnlTree
        '
        Me.pnlTree.Controls.Add(Me.pnlTab)
        Me.pnlTree.Controls.Add(Me.pnlShowHidden)
        Me.pnlTree.Controls.Add(Me.pnlDesc)
        Me.pnlTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTree.Location = New System.Drawing.Point(0, 0)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(220, 294)
        Me.pnlTree.TabIndex = 22
        '
        'pnlTab
        '
        Me.pnlTab.Controls.Add(Me.tabSort)
        Me.pnlTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTab.Location = New System.Drawing.Point(0, 0)
        Me.pnlTab.Name = "pnlTab"
        Me.pnlTab.Size = New System.Drawing.Size(220, 192)
        Me.pnlTab.TabIndex = 23
        '
        'tabSort
        '
        Me.tabSort.AllowDragReorder = False
        Me.tabSort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSort.Location = New System.Drawing.Point(0, 0)
        Me.tabSort.MediaPlayerDockSides = False
        Me.tabSort.Name = "tabSort"
        Me.tabSort.OfficeDockSides = False
        Me.tabSort.OfficeStyle = Crownwood.DotNetMagic.Controls.OfficeStyle.Office2003
        Me.tabSort.SelectedIndex = 0
        Me.tabSort.ShowDropSelect = False
        Me.tabSort.Size = New System.Drawing.Size(220, 192)
        Me.tabSort.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE
        Me.tabSort.TabIndex = 0
        Me.tabSort.TabPages.AddRange(New Crownwood.DotNetMagic.Controls.TabPage() {Me.TabPageCompany, Me.TabPageGroup, Me.TabPageTyp, Me.TabPageProtocol})
        Me.tabSort.TextTips = True
        '
        'pnlShowHidden
        '
        Me.pnlShowHidden.Controls.Add(Me.chkOnlyCompatibleDevices)
        Me.pnlShowHidden.Controls.Add(Me.chkShowHidden)
        Me.pnlShowHidden.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlShowHidden.Location = New System.Drawing.Point(0, 192)
        Me.pnlShowHidden.Name = "pnlShowHidden"
        Me.pnlShowHidden.Size = New System.Drawing.Size(220, 46)
        Me.pnlShowHidden.TabIndex = 33
        '
        'chkOnlyCompatibleDevices
        '
        Me.chkOnlyCompatibleDevices.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnlyCompatibleDevices.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnlyCompatibleDevices.Location = New System.Drawing.Point(8, 26)
        Me.chkOnlyCompatibleDevices.Name = "chkOnlyCompatibleDevices"
        Me.chkOnlyCompatibleDevices.Size = New System.Drawing.Size(206, 16)
        Me.chkOnlyCompatibleDevices.TabIndex = 10
        Me.chkOnlyCompatibleDevices.Text = "&Nur kompatible Geräte anzeigen"
        '
        'chkShowHidden
        '
        Me.chkShowHidden.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowHidden.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowHidden.Location = New System.Drawing.Point(8, 4)
        Me.chkShowHidden.Name = "chkShowHidden"
        Me.chkShowHidden.Size = New System.Drawing.Size(174, 16)
        Me.chkShowHidden.TabIndex = 9
        Me.chkShowHidden.Text = "&Gesperrte Geräte anzeigen"
        '
        'pnlDesc
        '
        Me.pnlDesc.Controls.Add(Me.lblDesc)
        Me.pnlDesc.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDesc.Location = New System.Drawing.Point(0, 238)
        Me.pnlDesc.Name = "pnlDesc"
        Me.pnlDesc.Size = New System.Drawing.Size(220, 56)
        Me.pnlDesc.TabIndex = 35
        '
        'lblDesc
        '
        Me.lblDesc.BackColor = System.Drawing.SystemColors.Info
        Me.lblDesc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDesc.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDesc.Location = New System.Drawing.Point(0, 0)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDesc.Size = New System.Drawing.Size(220, 56)
        Me.lblDesc.TabIndex = 36
        Me.lblDesc.Tag = "NOLANG"
        Me.lblDesc.UseMnemonic = False
        '
        'TitleBar1
        '
        Me.TitleBar1.ApplyMediaPlayerClearType = False
        Me.TitleBar1.BackColor = System.Drawing.Color.Aqua
        Me.TitleBar1.Direction = Crownwood.DotNetMagic.Common.LayoutDirection.Horizontal
        Me.TitleBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.TitleBar1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TitleBar1.GradientActiveColor = System.Drawing.Color.Yellow
        Me.TitleBar1.GradientColoring = Crownwood.DotNetMagic.Controls.GradientColoring.Active
        Me.TitleBar1.Location = New System.Drawing.Point(220, 0)
        Me.TitleBar1.MouseOverColor = System.Drawing.Color.Empty
        Me.TitleBar1.Name = "TitleBar1"
        Me.TitleBar1.Size = New System.Drawing.Size(20, 294)
        Me.TitleBar1.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE
        Me.TitleBar1.TabIndex = 20
        Me.TitleBar1.TabStop = False
        Me.TitleBar1.Text = "Baum-Ansicht"
        Me.TitleBar1.TextAlignment = System.Drawing.StringAlignment.Center
        Me.TitleBar1.Visible = False
        '
        'ctrlDeviceList
        '
        Me.ctrlDeviceList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctrlDeviceList.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ctrlDeviceList.Location = New System.Drawing.Point(0, 0)
        Me.ctrlDeviceList.Name = "ctrlDeviceList"
        Me.ctrlDeviceList.SearchPanelVisible = True
        Me.ctrlDeviceList.SelectedItem = Nothing
        Me.ctrlDeviceList.Size = New System.Drawing.Size(484, 219)
        Me.ctrlDeviceList.TabIndex = 11
        '
        'ctrlDeviceCatalogue
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlAll)
        Me.Controls.Add(Me.pnlButtons)
        Me.Name = "ctrlDeviceCatalogue"
        Me.Size = New System.Drawing.Size(728, 328)
        Me.TabPageCompany.ResumeLayout(False)
        Me.TabPageGroup.ResumeLayout(False)
        Me.TabPageTyp.ResumeLayout(False)
        Me.TabPageProtocol.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlAll.ResumeLayout(False)
        Me.pnlDetails.ResumeLayout(False)
        Me.pnlList.ResumeLayout(False)
        Me.pnlModule.ResumeLayout(False)
        Me.pnlShowTreeView.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlTree.ResumeLayout(False)
        Me.pnlTab.ResumeLayout(False)
        Me.tabSort.ResumeLayout(False)
        Me.pnlShowHidden.ResumeLayout(False)
        Me.pnlDesc.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
