Namespace QuaneVel
Partial Class frmUnloadControl
    Inherits PWUtil5.frmBaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
            m_Ctrl = Nothing
            m_Language = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtDevice As System.Windows.Forms.TextBox
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Public WithEvents imgCom As System.Windows.Forms.PictureBox
    Public WithEvents btOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnloadControl))
        Me.txtDevice = New System.Windows.Forms.TextBox()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.imgCom = New System.Windows.Forms.PictureBox()
        Me.btOK = New System.Windows.Forms.Button()
        CType(Me.imgCom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtDevice
        '
        Me.txtDevice.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDevice.Location = New System.Drawing.Point(70, 40)
        Me.txtDevice.Name = "txtDevice"
        Me.txtDevice.ReadOnly = True
        Me.txtDevice.Size = New System.Drawing.Size(232, 13)
        Me.txtDevice.TabIndex = 17
        '
        'lblCaption
        '
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(62, 10)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(244, 24)
        Me.lblCaption.TabIndex = 14
        Me.lblCaption.Text = "Fenster wird geschlossen. Bitte warten ..."
        '
        'imgCom
        '
        Me.imgCom.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgCom.Image = CType(resources.GetObject("imgCom.Image"), System.Drawing.Image)
        Me.imgCom.Location = New System.Drawing.Point(12, 16)
        Me.imgCom.Name = "imgCom"
        Me.imgCom.Size = New System.Drawing.Size(32, 32)
        Me.imgCom.TabIndex = 13
        Me.imgCom.TabStop = False
        '
        'btOK
        '
        Me.btOK.BackColor = System.Drawing.SystemColors.Control
        Me.btOK.CausesValidation = False
        Me.btOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btOK.Location = New System.Drawing.Point(230, 64)
        Me.btOK.Name = "btOK"
        Me.btOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btOK.Size = New System.Drawing.Size(80, 22)
        Me.btOK.TabIndex = 12
        Me.btOK.Text = "&Schließen"
        Me.btOK.UseVisualStyleBackColor = False
        '
        'frmUnloadControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(320, 91)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtDevice)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.imgCom)
        Me.Controls.Add(Me.btOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmUnloadControl"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Benutzerinterface schließen"
        CType(Me.imgCom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
