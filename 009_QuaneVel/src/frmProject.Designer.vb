Namespace QuaneVel
Partial Class frmProject
    Inherits frmPWStdForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            TerminateAddins()
            MainLanguage.Remove(Me)
            m_Language = Nothing
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Public WithEvents btSnap As System.Windows.Forms.Button
    Public WithEvents picTreeButtons As System.Windows.Forms.Panel
    Public WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents imgButtons As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer
    Friend WithEvents panelData As System.Windows.Forms.Panel
    Friend tabData As System.Windows.Forms.TabControl
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProject))
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.imgButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.picTreeButtons = New System.Windows.Forms.Panel()
        Me.btSnap = New System.Windows.Forms.Button()
        Me.panelData = New System.Windows.Forms.Panel()
        Me.picTreeButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgButtons
        '
        Me.imgButtons.ImageStream = CType(resources.GetObject("imgButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgButtons.TransparentColor = System.Drawing.Color.Silver
        Me.imgButtons.Images.SetKeyName(0, "")
        Me.imgButtons.Images.SetKeyName(1, "")
        Me.imgButtons.Images.SetKeyName(2, "")
        Me.imgButtons.Images.SetKeyName(3, "")
        Me.imgButtons.Images.SetKeyName(4, "")
        '
        'picTreeButtons
        '
        Me.picTreeButtons.BackColor = System.Drawing.SystemColors.Control
        Me.picTreeButtons.Controls.Add(Me.btSnap)
        Me.picTreeButtons.Cursor = System.Windows.Forms.Cursors.Default
        Me.picTreeButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picTreeButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picTreeButtons.Location = New System.Drawing.Point(0, 316)
        Me.picTreeButtons.Name = "picTreeButtons"
        Me.picTreeButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picTreeButtons.Size = New System.Drawing.Size(251, 27)
        Me.picTreeButtons.TabIndex = 1
        Me.picTreeButtons.Visible = False
        '
        'btSnap
        '
        Me.btSnap.BackColor = System.Drawing.SystemColors.Control
        Me.btSnap.Cursor = System.Windows.Forms.Cursors.Default
        Me.btSnap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btSnap.Image = CType(resources.GetObject("btSnap.Image"), System.Drawing.Image)
        Me.btSnap.Location = New System.Drawing.Point(0, 2)
        Me.btSnap.Name = "btSnap"
        Me.btSnap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btSnap.Size = New System.Drawing.Size(24, 24)
        Me.btSnap.TabIndex = 2
        Me.btSnap.TabStop = False
        Me.btSnap.Tag = "NOLANG"
        Me.btSnap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btSnap.UseVisualStyleBackColor = False
        Me.btSnap.Visible = False
        '
        'panelData
        '
        Me.panelData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelData.Location = New System.Drawing.Point(0, 0)
        Me.panelData.Name = "panelData"
        Me.panelData.Size = New System.Drawing.Size(251, 316)
        Me.panelData.TabIndex = 2
        '
        'frmProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        CType(Me, System.Windows.Forms.Form).BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(251, 343)
        Me.Controls.Add(Me.panelData)
        Me.Controls.Add(Me.picTreeButtons)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        CType(Me, System.Windows.Forms.Control).Name = "frmProject"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        CType(Me, System.Windows.Forms.Form).Text = "Projektfenster"
        Me.picTreeButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
