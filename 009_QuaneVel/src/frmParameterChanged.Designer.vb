Namespace QuaneVel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParameterChanged
    Inherits System.Windows.Forms.Form

#Region "Dispose Item Method"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
                If Not m_Language Is Nothing Then
                    m_Language.Dispose()
                    m_Language = Nothing
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub
#End Region ' Dispose Item Method

    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmParameterChanged))
        Me.btNo = New System.Windows.Forms.Button()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btYes = New System.Windows.Forms.Button()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.lblText0 = New System.Windows.Forms.Label()
        Me.lblText1 = New System.Windows.Forms.Label()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btNo
        '
        Me.btNo.BackColor = System.Drawing.SystemColors.Control
        Me.btNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.btNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btNo.Location = New System.Drawing.Point(151, 57)
        Me.btNo.Name = "btNo"
        Me.btNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btNo.Size = New System.Drawing.Size(80, 22)
        Me.btNo.TabIndex = 14
        Me.btNo.Text = "&Nein"
        Me.btNo.UseVisualStyleBackColor = False
        '
        'btHelp
        '
        Me.btHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.btHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btHelp.Location = New System.Drawing.Point(327, 57)
        Me.btHelp.Name = "btHelp"
        Me.btHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btHelp.Size = New System.Drawing.Size(80, 22)
        Me.btHelp.TabIndex = 16
        Me.btHelp.Text = "&Hilfe"
        Me.btHelp.UseVisualStyleBackColor = False
        '
        'btCancel
        '
        Me.btCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btCancel.Location = New System.Drawing.Point(239, 57)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btCancel.Size = New System.Drawing.Size(80, 22)
        Me.btCancel.TabIndex = 15
        Me.btCancel.Text = "&Abbruch"
        Me.btCancel.UseVisualStyleBackColor = False
        '
        'btYes
        '
        Me.btYes.BackColor = System.Drawing.SystemColors.Control
        Me.btYes.Cursor = System.Windows.Forms.Cursors.Default
        Me.btYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btYes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btYes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btYes.Location = New System.Drawing.Point(63, 57)
        Me.btYes.Name = "btYes"
        Me.btYes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btYes.Size = New System.Drawing.Size(80, 22)
        Me.btYes.TabIndex = 13
        Me.btYes.Text = "&Ja"
        Me.btYes.UseVisualStyleBackColor = False
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(7, 9)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(32, 32)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 18
        Me.Image1.TabStop = False
        '
        'lblText0
        '
        Me.lblText0.BackColor = System.Drawing.SystemColors.Control
        Me.lblText0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblText0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblText0.Location = New System.Drawing.Point(55, 9)
        Me.lblText0.Name = "lblText0"
        Me.lblText0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblText0.Size = New System.Drawing.Size(348, 17)
        Me.lblText0.TabIndex = 17
        Me.lblText0.Text = "Sie haben Geräteparameter geändert."
        Me.lblText0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblText1
        '
        Me.lblText1.BackColor = System.Drawing.SystemColors.Control
        Me.lblText1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblText1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblText1.Location = New System.Drawing.Point(55, 25)
        Me.lblText1.Name = "lblText1"
        Me.lblText1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblText1.Size = New System.Drawing.Size(348, 17)
        Me.lblText1.TabIndex = 19
        Me.lblText1.Text = "Wollen Sie die Daten speichern?"
        Me.lblText1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmParameterChanged
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(427, 93)
        Me.Controls.Add(Me.btNo)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btYes)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.lblText0)
        Me.Controls.Add(Me.lblText1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParameterChanged"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "QuaneVel Daten geändert"
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
    Public WithEvents btNo As System.Windows.Forms.Button
    Public WithEvents btHelp As System.Windows.Forms.Button
    Public WithEvents btCancel As System.Windows.Forms.Button
    Public WithEvents btYes As System.Windows.Forms.Button
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents lblText0 As System.Windows.Forms.Label
    Public WithEvents lblText1 As System.Windows.Forms.Label
End Class
End Namespace
