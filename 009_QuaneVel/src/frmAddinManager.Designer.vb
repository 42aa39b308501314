Namespace QuaneVel
Partial Class frmAddinManager
    Inherits PWUtil5.frmBaseForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            m_Language = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lsvAddins As PWUtil5.ctrlListView
    Friend WithEvents chkLoadOnStart As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnAddin As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnState As System.Windows.Forms.ColumnHeader
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btOptions As System.Windows.Forms.Button
    Friend WithEvents btInfo As System.Windows.Forms.Button
    Friend WithEvents txtAddin As System.Windows.Forms.TextBox
    Friend WithEvents ColumnManufacturer As System.Windows.Forms.ColumnHeader
    Friend WithEvents btLoad As System.Windows.Forms.Button
    Friend WithEvents btUnload As System.Windows.Forms.Button
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lsvAddins = New PWUtil5.ctrlListView()
        Me.ColumnAddin = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnManufacturer = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnState = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btOK = New System.Windows.Forms.Button()
        Me.chkLoadOnStart = New System.Windows.Forms.CheckBox()
        Me.btOptions = New System.Windows.Forms.Button()
        Me.btInfo = New System.Windows.Forms.Button()
        Me.txtAddin = New System.Windows.Forms.TextBox()
        Me.btLoad = New System.Windows.Forms.Button()
        Me.btUnload = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lsvAddins
        '
        Me.lsvAddins.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnAddin, Me.ColumnManufacturer, Me.ColumnState})
        Me.lsvAddins.FullRowSelect = True
        Me.lsvAddins.GridLines = True
        Me.lsvAddins.HideSelection = False
        Me.lsvAddins.Location = New System.Drawing.Point(4, 4)
        Me.lsvAddins.MultiSelect = False
        Me.lsvAddins.Name = "lsvAddins"
        Me.lsvAddins.Size = New System.Drawing.Size(498, 316)
        Me.lsvAddins.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lsvAddins.TabIndex = 0
        Me.lsvAddins.UseCompatibleStateImageBehavior = False
        Me.lsvAddins.View = System.Windows.Forms.View.Details
        '
        'ColumnAddin
        '
        Me.ColumnAddin.Text = "Addin"
        Me.ColumnAddin.Width = 170
        '
        'ColumnManufacturer
        '
        Me.ColumnManufacturer.Text = "Hersteller"
        Me.ColumnManufacturer.Width = 170
        '
        'ColumnState
        '
        Me.ColumnState.Text = "Status"
        Me.ColumnState.Width = 154
        '
        'btOK
        '
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.Location = New System.Drawing.Point(621, 297)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(100, 22)
        Me.btOK.TabIndex = 4
        Me.btOK.Text = "&OK"
        '
        'chkLoadOnStart
        '
        Me.chkLoadOnStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLoadOnStart.Location = New System.Drawing.Point(510, 45)
        Me.chkLoadOnStart.Name = "chkLoadOnStart"
        Me.chkLoadOnStart.Size = New System.Drawing.Size(207, 24)
        Me.chkLoadOnStart.TabIndex = 6
        Me.chkLoadOnStart.Text = "Beim Starten laden"
        '
        'btOptions
        '
        Me.btOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOptions.Location = New System.Drawing.Point(621, 108)
        Me.btOptions.Name = "btOptions"
        Me.btOptions.Size = New System.Drawing.Size(100, 22)
        Me.btOptions.TabIndex = 9
        Me.btOptions.Text = "&Optionen"
        '
        'btInfo
        '
        Me.btInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btInfo.Location = New System.Drawing.Point(510, 108)
        Me.btInfo.Name = "btInfo"
        Me.btInfo.Size = New System.Drawing.Size(100, 22)
        Me.btInfo.TabIndex = 8
        Me.btInfo.Text = "&Info"
        '
        'txtAddin
        '
        Me.txtAddin.BackColor = System.Drawing.SystemColors.Info
        Me.txtAddin.Location = New System.Drawing.Point(507, 4)
        Me.txtAddin.Name = "txtAddin"
        Me.txtAddin.ReadOnly = True
        Me.txtAddin.Size = New System.Drawing.Size(216, 20)
        Me.txtAddin.TabIndex = 10
        Me.txtAddin.TabStop = False
        '
        'btLoad
        '
        Me.btLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btLoad.Location = New System.Drawing.Point(510, 78)
        Me.btLoad.Name = "btLoad"
        Me.btLoad.Size = New System.Drawing.Size(100, 22)
        Me.btLoad.TabIndex = 11
        Me.btLoad.Text = "&Laden"
        '
        'btUnload
        '
        Me.btUnload.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btUnload.Location = New System.Drawing.Point(621, 78)
        Me.btUnload.Name = "btUnload"
        Me.btUnload.Size = New System.Drawing.Size(100, 22)
        Me.btUnload.TabIndex = 12
        Me.btUnload.Text = "&Entladen"
        '
        'frmAddinManager
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btOK
        Me.ClientSize = New System.Drawing.Size(726, 325)
        Me.ControlBox = False
        Me.Controls.Add(Me.btUnload)
        Me.Controls.Add(Me.btLoad)
        Me.Controls.Add(Me.txtAddin)
        Me.Controls.Add(Me.btOptions)
        Me.Controls.Add(Me.btInfo)
        Me.Controls.Add(Me.chkLoadOnStart)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lsvAddins)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddinManager"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Addin Manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
