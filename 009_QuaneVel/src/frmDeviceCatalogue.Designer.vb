Namespace QuaneVel
Partial Class frmDeviceCatalogue
    Inherits frmPWStdForm

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If

            'terminate all addins
            TerminateAddins()

            RemoveHandler SOLRIREL.SetSelectedUpdateManagerCatalogueNodeEvent, AddressOf Event_SetSelectedCatalogueNode
            RemoveHandler SOLRIREL.SetSelectedCatalogueNodeEvent, AddressOf Event_SetSelectedCatalogueNode
            RemoveHandler SOLRIREL.SetSelectedProjectNodeEvent, AddressOf Event_SetSelectedProjectNode

            MainLanguage.Remove(Me)
            m_Language = Nothing
        End If

        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Sie kann mit dem Windows Form-Designer modifiziert werden.  Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    Public WithEvents picButtons As PWUtil5.ButtonLibrary.ButtonBar
    Public WithEvents btAdd As PWUtil5.ButtonLibrary.CommandButton
    Public WithEvents btInfo As PWUtil5.ButtonLibrary.CommandButton
    Public WithEvents btInitializeDeviceDatabase As PWUtil5.ButtonLibrary.CommandButton
    Friend WithEvents pnlData As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeviceCatalogue))
        Me.picButtons = New PWUtil5.ButtonLibrary.ButtonBar()
        Me.btAdd = New PWUtil5.ButtonLibrary.CommandButton()
        Me.btInfo = New PWUtil5.ButtonLibrary.CommandButton()
        Me.btInitializeDeviceDatabase = New PWUtil5.ButtonLibrary.CommandButton()
        Me.pnlData = New System.Windows.Forms.Panel()
        Me.picButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'picButtons
        '
        Me.picButtons.Controls.Add(Me.btAdd)
        Me.picButtons.Controls.Add(Me.btInfo)
        Me.picButtons.Controls.Add(Me.btInitializeDeviceDatabase)
        Me.picButtons.Cursor = System.Windows.Forms.Cursors.Default
        Me.picButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picButtons.Location = New System.Drawing.Point(0, 268)
        Me.picButtons.Name = "picButtons"
        Me.picButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picButtons.Size = New System.Drawing.Size(784, 33)
        Me.picButtons.TabIndex = 9
        Me.picButtons.UseMaxLeftOffset = False
        '
        'btAdd
        '
        Me.btAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btAdd.BackColor = System.Drawing.SystemColors.Control
        Me.btAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.btAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btAdd.Location = New System.Drawing.Point(698, 6)
        Me.btAdd.Name = "btAdd"
        Me.btAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btAdd.Size = New System.Drawing.Size(80, 22)
        Me.btAdd.TabIndex = 16
        Me.btAdd.Text = "&Hinzufügen"
        Me.btAdd.UseVisualStyleBackColor = False
        '
        'btInfo
        '
        Me.btInfo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btInfo.BackColor = System.Drawing.SystemColors.Control
        Me.btInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.btInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btInfo.Location = New System.Drawing.Point(611, 6)
        Me.btInfo.Name = "btInfo"
        Me.btInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btInfo.Size = New System.Drawing.Size(80, 22)
        Me.btInfo.TabIndex = 15
        Me.btInfo.Text = "&Info"
        Me.btInfo.UseVisualStyleBackColor = False
        '
        'btInitializeDeviceDatabase
        '
        Me.btInitializeDeviceDatabase.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btInitializeDeviceDatabase.BackColor = System.Drawing.SystemColors.Control
        Me.btInitializeDeviceDatabase.Cursor = System.Windows.Forms.Cursors.Default
        Me.btInitializeDeviceDatabase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btInitializeDeviceDatabase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btInitializeDeviceDatabase.Location = New System.Drawing.Point(414, 6)
        Me.btInitializeDeviceDatabase.Name = "btInitializeDeviceDatabase"
        Me.btInitializeDeviceDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btInitializeDeviceDatabase.Size = New System.Drawing.Size(190, 22)
        Me.btInitializeDeviceDatabase.TabIndex = 14
        Me.btInitializeDeviceDatabase.Text = "Gerätekatalog reinitialisieren"
        Me.btInitializeDeviceDatabase.UseVisualStyleBackColor = False
        '
        'pnlData
        '
        Me.pnlData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlData.Location = New System.Drawing.Point(0, 0)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Size = New System.Drawing.Size(784, 268)
        Me.pnlData.TabIndex = 10
        '
        'frmDeviceCatalogue
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 301)
        Me.Controls.Add(Me.pnlData)
        Me.Controls.Add(Me.picButtons)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmDeviceCatalogue"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Gerätekatalog"
        Me.picButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
