Namespace QuaneVel
Partial Class frmAsyncAction
    Inherits PWUtil5.frmBaseForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Public WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents timStartAction As System.Windows.Forms.Timer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        pnlButtons = New System.Windows.Forms.Panel
        lblStatus = New System.Windows.Forms.Label
        btCancel = New System.Windows.Forms.Button
        pnlTop = New System.Windows.Forms.Panel
        timStartAction = New System.Windows.Forms.Timer(components)
        pnlButtons.SuspendLayout()
        SuspendLayout()
        '
        'pnlButtons
        '
        pnlButtons.BackColor = System.Drawing.Color.FromArgb(CType(220, Byte), CType(217, Byte), CType(211, Byte))
        pnlButtons.Controls.Add(lblStatus)
        pnlButtons.Controls.Add(btCancel)
        pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        pnlButtons.Location = New System.Drawing.Point(0, 77)
        pnlButtons.Name = "pnlButtons"
        pnlButtons.Size = New System.Drawing.Size(400, 76)
        pnlButtons.TabIndex = 14
        '
        'lblStatus
        '
        lblStatus.BackColor = System.Drawing.SystemColors.Info
        lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        lblStatus.Location = New System.Drawing.Point(44, 3)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New System.Drawing.Size(352, 36)
        lblStatus.TabIndex = 13
        lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btCancel
        '
        btCancel.BackColor = System.Drawing.Color.FromArgb(CType(220, Byte), CType(217, Byte), CType(211, Byte))
        btCancel.Cursor = System.Windows.Forms.Cursors.Arrow
        btCancel.DialogResult = System.Windows.Forms.DialogResult.None
        btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        btCancel.ForeColor = System.Drawing.SystemColors.ControlText
        btCancel.Location = New System.Drawing.Point(316, 48)
        btCancel.Name = "btCancel"
        btCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        btCancel.Size = New System.Drawing.Size(80, 22)
        btCancel.TabIndex = 12
        btCancel.Text = "&Abbruch"
        btCancel.UseVisualStyleBackColor = False
        '
        'pnlTop
        '
        pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(220, Byte), CType(217, Byte), CType(211, Byte))
        pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        pnlTop.Location = New System.Drawing.Point(0, 0)
        pnlTop.Name = "pnlTop"
        pnlTop.Size = New System.Drawing.Size(400, 77)
        pnlTop.TabIndex = 15
        '
        'timStartAction
        '
        timStartAction.Interval = 1
        '
        'frmAsyncAction
        '
        AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        AutoSize = True
        ClientSize = New System.Drawing.Size(400, 153)
        ControlBox = False
        Controls.Add(pnlTop)
        Controls.Add(pnlButtons)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmAsyncAction"
        ShowInTaskbar = False
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Text = "frmAsyncAction"
        pnlButtons.ResumeLayout(False)
        ResumeLayout(False)

    End Sub

End Class
End Namespace
