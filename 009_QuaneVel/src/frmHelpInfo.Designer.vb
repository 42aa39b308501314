Namespace QuaneVel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHelpInfo
#Region "Vom Windows Form-Designer generierter Code "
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
	
	'Hinweis: die folgende Prozedur ist für den Windows Form-Designer erforderlich
	'Kann mit dem Windows Form-Designer modifiziert werden.  Verwenden Sie nicht den Code-Editor zur Bearbeitung.
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Frame0 As System.Windows.Forms.GroupBox
	Public WithEvents btOk As System.Windows.Forms.Button
	Public WithEvents picButtons As System.Windows.Forms.Panel
	Public WithEvents imgCompany As System.Windows.Forms.PictureBox
	Public WithEvents lblInfo2 As System.Windows.Forms.Label
	Public WithEvents lblInfo1 As System.Windows.Forms.Label
	Friend WithEvents lblHelpLink As System.Windows.Forms.LinkLabel
	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer
	
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHelpInfo))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Frame0 = New System.Windows.Forms.GroupBox()
		Me.picButtons = New System.Windows.Forms.Panel()
		Me.btOk = New System.Windows.Forms.Button()
		Me.imgCompany = New System.Windows.Forms.PictureBox()
		Me.lblInfo2 = New System.Windows.Forms.Label()
		Me.lblInfo1 = New System.Windows.Forms.Label()
		Me.rtfCompany = New System.Windows.Forms.RichTextBox()
		Me.lblHelpLink = New System.Windows.Forms.LinkLabel()
		Me.picButtons.SuspendLayout()
		CType(Me.imgCompany, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(0, 252)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(549, 5)
		Me.Frame1.TabIndex = 11
		Me.Frame1.TabStop = False
		Me.Frame1.Tag = "NOLANG"
		'
		'Frame0
		'
		Me.Frame0.BackColor = System.Drawing.SystemColors.Control
		Me.Frame0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame0.Location = New System.Drawing.Point(-8, 88)
		Me.Frame0.Name = "Frame0"
		Me.Frame0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame0.Size = New System.Drawing.Size(554, 5)
		Me.Frame0.TabIndex = 7
		Me.Frame0.TabStop = False
		Me.Frame0.Tag = "NOLANG"
		'
		'picButtons
		'
		Me.picButtons.BackColor = System.Drawing.SystemColors.Control
		Me.picButtons.Controls.Add(Me.btOk)
		Me.picButtons.Cursor = System.Windows.Forms.Cursors.Default
		Me.picButtons.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.picButtons.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picButtons.Location = New System.Drawing.Point(0, 262)
		Me.picButtons.Name = "picButtons"
		Me.picButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picButtons.Size = New System.Drawing.Size(552, 39)
		Me.picButtons.TabIndex = 5
		Me.picButtons.TabStop = True
		'
		'btOk
		'
		Me.btOk.BackColor = System.Drawing.SystemColors.Control
		Me.btOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.btOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btOk.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btOk.Location = New System.Drawing.Point(460, 8)
		Me.btOk.Name = "btOk"
		Me.btOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btOk.Size = New System.Drawing.Size(80, 22)
		Me.btOk.TabIndex = 6
		Me.btOk.Text = "&OK"
		Me.btOk.UseVisualStyleBackColor = False
		'
		'imgCompany
		'
		Me.imgCompany.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgCompany.Image = CType(resources.GetObject("imgCompany.Image"), System.Drawing.Image)
		Me.imgCompany.Location = New System.Drawing.Point(8, 100)
		Me.imgCompany.Name = "imgCompany"
		Me.imgCompany.Size = New System.Drawing.Size(32, 32)
		Me.imgCompany.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.imgCompany.TabIndex = 12
		Me.imgCompany.TabStop = False
		'
		'lblInfo2
		'
		Me.lblInfo2.BackColor = System.Drawing.SystemColors.Control
		Me.lblInfo2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInfo2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInfo2.Location = New System.Drawing.Point(12, 31)
		Me.lblInfo2.Name = "lblInfo2"
		Me.lblInfo2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInfo2.Size = New System.Drawing.Size(531, 29)
		Me.lblInfo2.TabIndex = 2
		Me.lblInfo2.Text = "Unter der folgenden Web-Adresse finden Sie weitere Informationen oder können Sie " & _
		"sich das vollständige Paket von QuaneVel herunterladen:"
		'
		'lblInfo1
		'
		Me.lblInfo1.AutoSize = True
		Me.lblInfo1.BackColor = System.Drawing.SystemColors.Control
		Me.lblInfo1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInfo1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInfo1.Location = New System.Drawing.Point(12, 9)
		Me.lblInfo1.Name = "lblInfo1"
		Me.lblInfo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInfo1.Size = New System.Drawing.Size(160, 13)
		Me.lblInfo1.TabIndex = 0
		Me.lblInfo1.Tag = ""
		Me.lblInfo1.Text = "Die Hilfe-Datei ist nicht installiert."
		'
		'rtfCompany
		'
		Me.rtfCompany.BackColor = System.Drawing.SystemColors.Control
		Me.rtfCompany.Location = New System.Drawing.Point(48, 96)
		Me.rtfCompany.Name = "rtfCompany"
		Me.rtfCompany.Size = New System.Drawing.Size(495, 150)
		Me.rtfCompany.TabIndex = 16
		Me.rtfCompany.Text = ""
		'
		'lblHelpLink
		'
		Me.lblHelpLink.AutoSize = True
		Me.lblHelpLink.Location = New System.Drawing.Point(21, 64)
		Me.lblHelpLink.Name = "lblHelpLink"
		Me.lblHelpLink.Size = New System.Drawing.Size(59, 13)
		Me.lblHelpLink.TabIndex = 17
		Me.lblHelpLink.TabStop = True
		Me.lblHelpLink.Text = "LinkLabel1"
		'
		'frmHelpInfo
		'
		Me.AcceptButton = Me.btOk
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.btOk
		Me.ClientSize = New System.Drawing.Size(552, 301)
		Me.Controls.Add(Me.lblHelpLink)
		Me.Controls.Add(Me.rtfCompany)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Frame0)
		Me.Controls.Add(Me.picButtons)
		Me.Controls.Add(Me.imgCompany)
		Me.Controls.Add(Me.lblInfo2)
		Me.Controls.Add(Me.lblInfo1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(151, 216)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmHelpInfo"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Info Hilfe"
		Me.picButtons.ResumeLayout(False)
		CType(Me.imgCompany, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents rtfCompany As System.Windows.Forms.RichTextBox
#End Region 
End Class
End Namespace
