Namespace QuaneVel
Partial Friend Class frmDeviceSelector
	Inherits PWUtil5.frmBaseForm

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
            m_Language = Nothing
        End If
        MyBase.Dispose(Disposing)
    End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents btOk As System.Windows.Forms.Button
	Public WithEvents picButtons As System.Windows.Forms.Panel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents lsvModule As PWUtil5.ctrlListView
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
	Friend WithEvents imgTree As System.Windows.Forms.ImageList
	Friend WithEvents lblDesc As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeviceSelector))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picButtons = New System.Windows.Forms.Panel
        Me.lblDesc = New System.Windows.Forms.Label
        Me.btOk = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lsvModule = New PWUtil5.ctrlListView
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.imgTree = New System.Windows.Forms.ImageList(Me.components)
        Me.picButtons.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'picButtons
        '
        Me.picButtons.BackColor = System.Drawing.SystemColors.Control
        Me.picButtons.Controls.Add(Me.lblDesc)
        Me.picButtons.Controls.Add(Me.btOk)
        Me.picButtons.Cursor = System.Windows.Forms.Cursors.Default
        Me.picButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picButtons.Location = New System.Drawing.Point(0, 443)
        Me.picButtons.Name = "picButtons"
        Me.picButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picButtons.Size = New System.Drawing.Size(586, 36)
        Me.picButtons.TabIndex = 5
        Me.picButtons.TabStop = True
        '
        'lblDesc
        '
        Me.lblDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDesc.Location = New System.Drawing.Point(6, 8)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(486, 18)
        Me.lblDesc.TabIndex = 7
        Me.lblDesc.Text = "Angehakte Geräte sind im Gerätekatalog für alle Benutzer freigeschaltet."
        '
        'btOk
        '
        Me.btOk.BackColor = System.Drawing.SystemColors.Control
        Me.btOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btOk.Location = New System.Drawing.Point(498, 6)
        Me.btOk.Name = "btOk"
        Me.btOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btOk.Size = New System.Drawing.Size(80, 22)
        Me.btOk.TabIndex = 6
        Me.btOk.Text = "&OK"
        Me.btOk.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lsvModule)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(586, 443)
        Me.Panel1.TabIndex = 6
        '
        'lsvModule
        '
        Me.lsvModule.CheckBoxes = True
        Me.lsvModule.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader4, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lsvModule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvModule.FullRowSelect = True
        Me.lsvModule.GridLines = True
        Me.lsvModule.HideSelection = False
        Me.lsvModule.LargeImageList = Me.imgTree
        Me.lsvModule.Location = New System.Drawing.Point(0, 0)
        Me.lsvModule.MultiSelect = False
        Me.lsvModule.Name = "lsvModule"
        Me.lsvModule.Size = New System.Drawing.Size(586, 443)
        Me.lsvModule.SmallImageList = Me.imgTree
        Me.lsvModule.TabIndex = 0
        Me.lsvModule.UseCompatibleStateImageBehavior = False
        Me.lsvModule.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Gerät"
        Me.ColumnHeader1.Width = 211
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Protokoll"
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Hersteller"
        Me.ColumnHeader2.Width = 182
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Gruppe"
        Me.ColumnHeader3.Width = 89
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
        '
        'frmDeviceSelector
        '
        Me.AcceptButton = Me.btOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btOk
        Me.ClientSize = New System.Drawing.Size(586, 479)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.picButtons)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(151, 216)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDeviceSelector"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gerätekatalog verwalten"
        Me.picButtons.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
