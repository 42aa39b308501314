Namespace QuaneVel
Partial Class frmAbout
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Frame0 = New System.Windows.Forms.GroupBox
        Me.picButtons = New System.Windows.Forms.Panel
        Me.btOk = New System.Windows.Forms.Button
        Me.imgCompany = New System.Windows.Forms.PictureBox
        Me.lblCPath2 = New System.Windows.Forms.Label
        Me.lblCPath1 = New System.Windows.Forms.Label
        Me.lblCPath0 = New System.Windows.Forms.Label
        Me.lblPath2 = New System.Windows.Forms.Label
        Me.lblPath1 = New System.Windows.Forms.Label
        Me.lblPath0 = New System.Windows.Forms.Label
        Me.lblDordevelQuadalio = New System.Windows.Forms.Label
        Me.lblVersionNum = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblProgram = New System.Windows.Forms.Label
        Me.imgLogo = New System.Windows.Forms.PictureBox
        Me.rtfCompany = New System.Windows.Forms.RichTextBox
        Me.picButtons.SuspendLayout()
        CType(Me.imgCompany, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgLogo, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.picButtons.Location = New System.Drawing.Point(0, 338)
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
        'lblCPath2
        '
        Me.lblCPath2.BackColor = System.Drawing.SystemColors.Control
        Me.lblCPath2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCPath2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCPath2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCPath2.Location = New System.Drawing.Point(147, 315)
        Me.lblCPath2.Name = "lblCPath2"
        Me.lblCPath2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCPath2.Size = New System.Drawing.Size(396, 20)
        Me.lblCPath2.TabIndex = 14
        Me.lblCPath2.Tag = "NOLANG"
        Me.lblCPath2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCPath1
        '
        Me.lblCPath1.BackColor = System.Drawing.SystemColors.Control
        Me.lblCPath1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCPath1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCPath1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCPath1.Location = New System.Drawing.Point(147, 288)
        Me.lblCPath1.Name = "lblCPath1"
        Me.lblCPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCPath1.Size = New System.Drawing.Size(396, 20)
        Me.lblCPath1.TabIndex = 13
        Me.lblCPath1.Tag = "NOLANG"
        Me.lblCPath1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCPath0
        '
        Me.lblCPath0.BackColor = System.Drawing.SystemColors.Control
        Me.lblCPath0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCPath0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCPath0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCPath0.Location = New System.Drawing.Point(147, 264)
        Me.lblCPath0.Name = "lblCPath0"
        Me.lblCPath0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCPath0.Size = New System.Drawing.Size(396, 20)
        Me.lblCPath0.TabIndex = 12
        Me.lblCPath0.Tag = "NOLANG"
        Me.lblCPath0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPath2
        '
        Me.lblPath2.BackColor = System.Drawing.SystemColors.Control
        Me.lblPath2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPath2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPath2.Location = New System.Drawing.Point(8, 315)
        Me.lblPath2.Name = "lblPath2"
        Me.lblPath2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPath2.Size = New System.Drawing.Size(136, 20)
        Me.lblPath2.TabIndex = 10
        Me.lblPath2.Text = "XML Schema Verzeichnis"
        Me.lblPath2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPath1
        '
        Me.lblPath1.BackColor = System.Drawing.SystemColors.Control
        Me.lblPath1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPath1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPath1.Location = New System.Drawing.Point(8, 288)
        Me.lblPath1.Name = "lblPath1"
        Me.lblPath1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPath1.Size = New System.Drawing.Size(136, 20)
        Me.lblPath1.TabIndex = 9
        Me.lblPath1.Text = "Zubehör Verzeichnis"
        Me.lblPath1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPath0
        '
        Me.lblPath0.BackColor = System.Drawing.SystemColors.Control
        Me.lblPath0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPath0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPath0.Location = New System.Drawing.Point(8, 264)
        Me.lblPath0.Name = "lblPath0"
        Me.lblPath0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPath0.Size = New System.Drawing.Size(136, 20)
        Me.lblPath0.TabIndex = 8
        Me.lblPath0.Text = "Applikations Verzeichnis"
        Me.lblPath0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDordevelQuadalio
        '
        Me.lblDordevelQuadalio.AutoSize = True
        Me.lblDordevelQuadalio.BackColor = System.Drawing.SystemColors.Control
        Me.lblDordevelQuadalio.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDordevelQuadalio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDordevelQuadalio.Location = New System.Drawing.Point(48, 48)
        Me.lblDordevelQuadalio.Name = "lblDordevelQuadalio"
        Me.lblDordevelQuadalio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDordevelQuadalio.Size = New System.Drawing.Size(78, 13)
        Me.lblDordevelQuadalio.TabIndex = 4
        Me.lblDordevelQuadalio.Tag = "NOLANG"
        Me.lblDordevelQuadalio.Text = "Dordevel+Quadalio"
        '
        'lblVersionNum
        '
        Me.lblVersionNum.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersionNum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersionNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersionNum.Location = New System.Drawing.Point(100, 28)
        Me.lblVersionNum.Name = "lblVersionNum"
        Me.lblVersionNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersionNum.Size = New System.Drawing.Size(437, 13)
        Me.lblVersionNum.TabIndex = 3
        Me.lblVersionNum.Tag = "NOLANG"
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Location = New System.Drawing.Point(48, 28)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.Size = New System.Drawing.Size(58, 13)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "Version"
        '
        'lblCopyright
        '
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.BackColor = System.Drawing.SystemColors.Control
        Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCopyright.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCopyright.Location = New System.Drawing.Point(48, 68)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCopyright.Size = New System.Drawing.Size(124, 13)
        Me.lblCopyright.TabIndex = 1
        Me.lblCopyright.Text = "Alle Rechte vorbehalten!"
        '
        'lblProgram
        '
        Me.lblProgram.AutoSize = True
        Me.lblProgram.BackColor = System.Drawing.SystemColors.Control
        Me.lblProgram.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProgram.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgram.Location = New System.Drawing.Point(48, 8)
        Me.lblProgram.Name = "lblProgram"
        Me.lblProgram.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProgram.Size = New System.Drawing.Size(58, 13)
        Me.lblProgram.TabIndex = 0
        Me.lblProgram.Tag = "NOLANG"
        Me.lblProgram.Text = "QuaneVel"
        '
        'imgLogo
        '
        Me.imgLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgLogo.Image = CType(resources.GetObject("imgLogo.Image"), System.Drawing.Image)
        Me.imgLogo.Location = New System.Drawing.Point(8, 8)
        Me.imgLogo.Name = "imgLogo"
        Me.imgLogo.Size = New System.Drawing.Size(32, 32)
        Me.imgLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgLogo.TabIndex = 15
        Me.imgLogo.TabStop = False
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
        'frmAbout
        '
        Me.AcceptButton = Me.btOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btOk
        Me.ClientSize = New System.Drawing.Size(552, 377)
        Me.Controls.Add(Me.rtfCompany)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame0)
        Me.Controls.Add(Me.picButtons)
        Me.Controls.Add(Me.imgCompany)
        Me.Controls.Add(Me.lblCPath2)
        Me.Controls.Add(Me.lblCPath1)
        Me.Controls.Add(Me.lblCPath0)
        Me.Controls.Add(Me.lblPath2)
        Me.Controls.Add(Me.lblPath1)
        Me.Controls.Add(Me.lblPath0)
        Me.Controls.Add(Me.lblDordevelQuadalio)
        Me.Controls.Add(Me.lblVersionNum)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblProgram)
        Me.Controls.Add(Me.imgLogo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(151, 216)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Info über"
        Me.picButtons.ResumeLayout(False)
        CType(Me.imgCompany, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
            m_Language = Nothing
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Frame0 As System.Windows.Forms.GroupBox
    Public WithEvents btOk As System.Windows.Forms.Button
    Public WithEvents picButtons As System.Windows.Forms.Panel
    Public WithEvents imgCompany As System.Windows.Forms.PictureBox
    Public WithEvents lblCPath2 As System.Windows.Forms.Label
    Public WithEvents lblCPath1 As System.Windows.Forms.Label
    Public WithEvents lblCPath0 As System.Windows.Forms.Label
    Public WithEvents lblPath2 As System.Windows.Forms.Label
    Public WithEvents lblPath1 As System.Windows.Forms.Label
    Public WithEvents lblPath0 As System.Windows.Forms.Label
    Public WithEvents lblDordevelQuadalio As System.Windows.Forms.Label
    Public WithEvents lblVersionNum As System.Windows.Forms.Label
    Public WithEvents lblVersion As System.Windows.Forms.Label
    Public WithEvents lblCopyright As System.Windows.Forms.Label
    Public WithEvents lblProgram As System.Windows.Forms.Label
    Public WithEvents imgLogo As System.Windows.Forms.PictureBox
    Friend WithEvents rtfCompany As System.Windows.Forms.RichTextBox
#End Region
End Class
End Namespace
