Namespace QuaneVel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
#Region "Vom Windows Form-Designer generierter Code "
    Inherits PWUtil5.frmBaseForm


    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
            CType(m_Language, PWUtil5.clsBase).Dispose()
            m_Language = Nothing
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents chkMaximizeParWindows As System.Windows.Forms.CheckBox
	Public WithEvents frameProject As System.Windows.Forms.GroupBox
	Public WithEvents cmbLanguage As System.Windows.Forms.ComboBox
	Public WithEvents frameLanguage As System.Windows.Forms.GroupBox
	Public WithEvents chkShowDtmErrors As System.Windows.Forms.CheckBox
	Public WithEvents frameErrorMessage As System.Windows.Forms.GroupBox
	Friend WithEvents chkMemoryManagement As System.Windows.Forms.CheckBox
	Public WithEvents chkReloadProjectLayout As System.Windows.Forms.CheckBox
	Public WithEvents chkProjectAutoconnect As System.Windows.Forms.CheckBox
	Public WithEvents frameProgram As System.Windows.Forms.GroupBox
	Public WithEvents chkSingleInstance As System.Windows.Forms.CheckBox
    Friend WithEvents panelButtons As System.Windows.Forms.Panel
	Public WithEvents btCancel As System.Windows.Forms.Button
	Public WithEvents frameDiagnosisScan As System.Windows.Forms.GroupBox
    Friend WithEvents lblBoxTimeoutText As System.Windows.Forms.Label
	Public WithEvents numericUpDownTimeout As System.Windows.Forms.NumericUpDown
	Public WithEvents chkShowProgressWindow As System.Windows.Forms.CheckBox
    Friend WithEvents frameProgramStart As System.Windows.Forms.GroupBox
    Friend WithEvents rdProgramStart2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdProgramStart1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdProgramStart3 As System.Windows.Forms.RadioButton
    Public WithEvents btOK As System.Windows.Forms.Button
    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Sie kann mit dem Windows Form-Designer modifiziert werden.
    'Die Modifikation mit einem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frameProject = New System.Windows.Forms.GroupBox()
        Me.chkShowProgressWindow = New System.Windows.Forms.CheckBox()
        Me.chkProjectAutoconnect = New System.Windows.Forms.CheckBox()
        Me.chkReloadProjectLayout = New System.Windows.Forms.CheckBox()
        Me.chkMemoryManagement = New System.Windows.Forms.CheckBox()
        Me.chkMaximizeParWindows = New System.Windows.Forms.CheckBox()
        Me.frameLanguage = New System.Windows.Forms.GroupBox()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.frameErrorMessage = New System.Windows.Forms.GroupBox()
        Me.chkShowDtmErrors = New System.Windows.Forms.CheckBox()
        Me.frameProgram = New System.Windows.Forms.GroupBox()
        Me.chkSingleInstance = New System.Windows.Forms.CheckBox()
        Me.panelButtons = New System.Windows.Forms.Panel()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.frameDiagnosisScan = New System.Windows.Forms.GroupBox()
        Me.numericUpDownTimeout = New System.Windows.Forms.NumericUpDown()
        Me.lblBoxTimeoutText = New System.Windows.Forms.Label()
        Me.frameProgramStart = New System.Windows.Forms.GroupBox()
        Me.rdProgramStart3 = New System.Windows.Forms.RadioButton()
        Me.rdProgramStart2 = New System.Windows.Forms.RadioButton()
        Me.rdProgramStart1 = New System.Windows.Forms.RadioButton()
        Me.frameDeviceCatalog = New System.Windows.Forms.GroupBox()
        Me.chkDeviceCatalogScan = New System.Windows.Forms.CheckBox()
        Me.frameProject.SuspendLayout()
        Me.frameLanguage.SuspendLayout()
        Me.frameErrorMessage.SuspendLayout()
        Me.frameProgram.SuspendLayout()
        Me.panelButtons.SuspendLayout()
        Me.frameDiagnosisScan.SuspendLayout()
        CType(Me.numericUpDownTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameProgramStart.SuspendLayout()
        Me.frameDeviceCatalog.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameProject
        '
        Me.frameProject.BackColor = System.Drawing.SystemColors.Control
        Me.frameProject.Controls.Add(Me.chkShowProgressWindow)
        Me.frameProject.Controls.Add(Me.chkProjectAutoconnect)
        Me.frameProject.Controls.Add(Me.chkReloadProjectLayout)
        Me.frameProject.Controls.Add(Me.chkMemoryManagement)
        Me.frameProject.Controls.Add(Me.chkMaximizeParWindows)
        Me.frameProject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.frameProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameProject.Location = New System.Drawing.Point(262, 5)
        Me.frameProject.Name = "frameProject"
        Me.frameProject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameProject.Size = New System.Drawing.Size(339, 177)
        Me.frameProject.TabIndex = 7
        Me.frameProject.TabStop = False
        Me.frameProject.Text = "Projekt"
        '
        'chkShowProgressWindow
        '
        Me.chkShowProgressWindow.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowProgressWindow.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowProgressWindow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowProgressWindow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowProgressWindow.Location = New System.Drawing.Point(13, 135)
        Me.chkShowProgressWindow.Name = "chkShowProgressWindow"
        Me.chkShowProgressWindow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowProgressWindow.Size = New System.Drawing.Size(320, 25)
        Me.chkShowProgressWindow.TabIndex = 12
        Me.chkShowProgressWindow.Text = "Fortschritt in eigenem Fenster anzeigen"
        Me.chkShowProgressWindow.UseVisualStyleBackColor = False
        '
        'chkProjectAutoconnect
        '
        Me.chkProjectAutoconnect.BackColor = System.Drawing.SystemColors.Control
        Me.chkProjectAutoconnect.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkProjectAutoconnect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkProjectAutoconnect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkProjectAutoconnect.Location = New System.Drawing.Point(13, 47)
        Me.chkProjectAutoconnect.Name = "chkProjectAutoconnect"
        Me.chkProjectAutoconnect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkProjectAutoconnect.Size = New System.Drawing.Size(320, 25)
        Me.chkProjectAutoconnect.TabIndex = 9
        Me.chkProjectAutoconnect.Text = "Automatischer Verbindungsaufbau beim Projekt-Laden"
        Me.chkProjectAutoconnect.UseVisualStyleBackColor = False
        '
        'chkReloadProjectLayout
        '
        Me.chkReloadProjectLayout.BackColor = System.Drawing.SystemColors.Control
        Me.chkReloadProjectLayout.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReloadProjectLayout.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkReloadProjectLayout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReloadProjectLayout.Location = New System.Drawing.Point(13, 16)
        Me.chkReloadProjectLayout.Name = "chkReloadProjectLayout"
        Me.chkReloadProjectLayout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReloadProjectLayout.Size = New System.Drawing.Size(320, 25)
        Me.chkReloadProjectLayout.TabIndex = 8
        Me.chkReloadProjectLayout.Text = "Projektzustand beim Projekt-Laden wiederherstellen"
        Me.chkReloadProjectLayout.UseVisualStyleBackColor = False
        '
        'chkMemoryManagement
        '
        Me.chkMemoryManagement.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkMemoryManagement.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMemoryManagement.Location = New System.Drawing.Point(13, 104)
        Me.chkMemoryManagement.Name = "chkMemoryManagement"
        Me.chkMemoryManagement.Size = New System.Drawing.Size(320, 32)
        Me.chkMemoryManagement.TabIndex = 11
        Me.chkMemoryManagement.Text = "Speicheroptimierte Projektverwaltung verwenden (empfohlen bei Projekten mit mehr " & _
    "als 20 DTMs)"
        '
        'chkMaximizeParWindows
        '
        Me.chkMaximizeParWindows.BackColor = System.Drawing.SystemColors.Control
        Me.chkMaximizeParWindows.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMaximizeParWindows.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMaximizeParWindows.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMaximizeParWindows.Location = New System.Drawing.Point(13, 76)
        Me.chkMaximizeParWindows.Name = "chkMaximizeParWindows"
        Me.chkMaximizeParWindows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMaximizeParWindows.Size = New System.Drawing.Size(320, 25)
        Me.chkMaximizeParWindows.TabIndex = 10
        Me.chkMaximizeParWindows.Text = "Geräte Fenster maximiert öffnen"
        Me.chkMaximizeParWindows.UseVisualStyleBackColor = False
        '
        'frameLanguage
        '
        Me.frameLanguage.BackColor = System.Drawing.SystemColors.Control
        Me.frameLanguage.Controls.Add(Me.cmbLanguage)
        Me.frameLanguage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.frameLanguage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameLanguage.Location = New System.Drawing.Point(6, 6)
        Me.frameLanguage.Name = "frameLanguage"
        Me.frameLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLanguage.Size = New System.Drawing.Size(250, 54)
        Me.frameLanguage.TabIndex = 0
        Me.frameLanguage.TabStop = False
        Me.frameLanguage.Tag = ""
        Me.frameLanguage.Text = "Sprache/Language"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLanguage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLanguage.Location = New System.Drawing.Point(8, 20)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLanguage.Size = New System.Drawing.Size(236, 21)
        Me.cmbLanguage.TabIndex = 1
        Me.cmbLanguage.Tag = "NOLANG"
        '
        'frameErrorMessage
        '
        Me.frameErrorMessage.BackColor = System.Drawing.SystemColors.Control
        Me.frameErrorMessage.Controls.Add(Me.chkShowDtmErrors)
        Me.frameErrorMessage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.frameErrorMessage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameErrorMessage.Location = New System.Drawing.Point(6, 63)
        Me.frameErrorMessage.Name = "frameErrorMessage"
        Me.frameErrorMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameErrorMessage.Size = New System.Drawing.Size(250, 57)
        Me.frameErrorMessage.TabIndex = 1
        Me.frameErrorMessage.TabStop = False
        Me.frameErrorMessage.Tag = ""
        Me.frameErrorMessage.Text = "Fehlermeldungen"
        '
        'chkShowDtmErrors
        '
        Me.chkShowDtmErrors.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowDtmErrors.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowDtmErrors.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowDtmErrors.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowDtmErrors.Location = New System.Drawing.Point(12, 18)
        Me.chkShowDtmErrors.Name = "chkShowDtmErrors"
        Me.chkShowDtmErrors.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowDtmErrors.Size = New System.Drawing.Size(232, 30)
        Me.chkShowDtmErrors.TabIndex = 2
        Me.chkShowDtmErrors.Text = "Meldungsdialog bei Gerätefehlern anzeigen"
        Me.chkShowDtmErrors.UseVisualStyleBackColor = False
        '
        'frameProgram
        '
        Me.frameProgram.BackColor = System.Drawing.SystemColors.Control
        Me.frameProgram.Controls.Add(Me.chkSingleInstance)
        Me.frameProgram.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.frameProgram.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameProgram.Location = New System.Drawing.Point(6, 123)
        Me.frameProgram.Name = "frameProgram"
        Me.frameProgram.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameProgram.Size = New System.Drawing.Size(250, 59)
        Me.frameProgram.TabIndex = 3
        Me.frameProgram.TabStop = False
        Me.frameProgram.Tag = ""
        Me.frameProgram.Text = "Programm"
        '
        'chkSingleInstance
        '
        Me.chkSingleInstance.BackColor = System.Drawing.SystemColors.Control
        Me.chkSingleInstance.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSingleInstance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSingleInstance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSingleInstance.Location = New System.Drawing.Point(12, 18)
        Me.chkSingleInstance.Name = "chkSingleInstance"
        Me.chkSingleInstance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSingleInstance.Size = New System.Drawing.Size(232, 30)
        Me.chkSingleInstance.TabIndex = 4
        Me.chkSingleInstance.Text = "Nur 1 Kopie von QuaneVel gleichzeitig erlaubt"
        Me.chkSingleInstance.UseVisualStyleBackColor = False
        '
        'panelButtons
        '
        Me.panelButtons.Controls.Add(Me.btCancel)
        Me.panelButtons.Controls.Add(Me.btOK)
        Me.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelButtons.Location = New System.Drawing.Point(0, 324)
        Me.panelButtons.Name = "panelButtons"
        Me.panelButtons.Size = New System.Drawing.Size(610, 40)
        Me.panelButtons.TabIndex = 17
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btCancel.Location = New System.Drawing.Point(523, 13)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btCancel.Size = New System.Drawing.Size(80, 22)
        Me.btCancel.TabIndex = 19
        Me.btCancel.Text = "Abbruch"
        Me.btCancel.UseVisualStyleBackColor = False
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.BackColor = System.Drawing.SystemColors.Control
        Me.btOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btOK.Location = New System.Drawing.Point(430, 13)
        Me.btOK.Name = "btOK"
        Me.btOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btOK.Size = New System.Drawing.Size(80, 22)
        Me.btOK.TabIndex = 18
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = False
        '
        'frameDiagnosisScan
        '
        Me.frameDiagnosisScan.Controls.Add(Me.numericUpDownTimeout)
        Me.frameDiagnosisScan.Controls.Add(Me.lblBoxTimeoutText)
        Me.frameDiagnosisScan.Location = New System.Drawing.Point(6, 188)
        Me.frameDiagnosisScan.Name = "frameDiagnosisScan"
        Me.frameDiagnosisScan.Size = New System.Drawing.Size(250, 62)
        Me.frameDiagnosisScan.TabIndex = 5
        Me.frameDiagnosisScan.TabStop = False
        Me.frameDiagnosisScan.Text = "Diagnose Scan"
        Me.frameDiagnosisScan.Visible = False
        '
        'numericUpDownTimeout
        '
        Me.numericUpDownTimeout.Location = New System.Drawing.Point(197, 19)
        Me.numericUpDownTimeout.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numericUpDownTimeout.Name = "numericUpDownTimeout"
        Me.numericUpDownTimeout.Size = New System.Drawing.Size(47, 20)
        Me.numericUpDownTimeout.TabIndex = 6
        Me.numericUpDownTimeout.ThousandsSeparator = True
        '
        'lblBoxTimeoutText
        '
        Me.lblBoxTimeoutText.BackColor = System.Drawing.SystemColors.Control
        Me.lblBoxTimeoutText.Location = New System.Drawing.Point(8, 17)
        Me.lblBoxTimeoutText.Name = "lblBoxTimeoutText"
        Me.lblBoxTimeoutText.Size = New System.Drawing.Size(183, 42)
        Me.lblBoxTimeoutText.TabIndex = 1
        Me.lblBoxTimeoutText.Text = "Max. Antwortzeit für eine  Scan-Anfrage in Sekunden"
        '
        'frameProgramStart
        '
        Me.frameProgramStart.Controls.Add(Me.rdProgramStart3)
        Me.frameProgramStart.Controls.Add(Me.rdProgramStart2)
        Me.frameProgramStart.Controls.Add(Me.rdProgramStart1)
        Me.frameProgramStart.Location = New System.Drawing.Point(262, 188)
        Me.frameProgramStart.Name = "frameProgramStart"
        Me.frameProgramStart.Size = New System.Drawing.Size(339, 130)
        Me.frameProgramStart.TabIndex = 13
        Me.frameProgramStart.TabStop = False
        Me.frameProgramStart.Text = "Programmstart"
        '
        'rdProgramStart3
        '
        Me.rdProgramStart3.AutoSize = True
        Me.rdProgramStart3.Location = New System.Drawing.Point(13, 77)
        Me.rdProgramStart3.Name = "rdProgramStart3"
        Me.rdProgramStart3.Size = New System.Drawing.Size(104, 17)
        Me.rdProgramStart3.TabIndex = 16
        Me.rdProgramStart3.TabStop = True
        Me.rdProgramStart3.Text = "Wizard anzeigen"
        Me.rdProgramStart3.UseVisualStyleBackColor = True
        '
        'rdProgramStart2
        '
        Me.rdProgramStart2.AutoSize = True
        Me.rdProgramStart2.Location = New System.Drawing.Point(13, 54)
        Me.rdProgramStart2.Name = "rdProgramStart2"
        Me.rdProgramStart2.Size = New System.Drawing.Size(124, 17)
        Me.rdProgramStart2.TabIndex = 15
        Me.rdProgramStart2.TabStop = True
        Me.rdProgramStart2.Text = "letztes Projekt öffnen"
        Me.rdProgramStart2.UseVisualStyleBackColor = True
        '
        'rdProgramStart1
        '
        Me.rdProgramStart1.AutoSize = True
        Me.rdProgramStart1.Location = New System.Drawing.Point(13, 32)
        Me.rdProgramStart1.Name = "rdProgramStart1"
        Me.rdProgramStart1.Size = New System.Drawing.Size(122, 17)
        Me.rdProgramStart1.TabIndex = 14
        Me.rdProgramStart1.TabStop = True
        Me.rdProgramStart1.Text = "leeres Projekt öffnen"
        Me.rdProgramStart1.UseVisualStyleBackColor = True
        '
        'frameDeviceCatalog
        '
        Me.frameDeviceCatalog.Controls.Add(Me.chkDeviceCatalogScan)
        Me.frameDeviceCatalog.Location = New System.Drawing.Point(6, 256)
        Me.frameDeviceCatalog.Name = "frameDeviceCatalog"
        Me.frameDeviceCatalog.Size = New System.Drawing.Size(250, 62)
        Me.frameDeviceCatalog.TabIndex = 19
        Me.frameDeviceCatalog.TabStop = False
        Me.frameDeviceCatalog.Text = "Gerätekatalog"
        '
        'chkDeviceCatalogScan
        '
        Me.chkDeviceCatalogScan.BackColor = System.Drawing.SystemColors.Control
        Me.chkDeviceCatalogScan.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDeviceCatalogScan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDeviceCatalogScan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDeviceCatalogScan.Location = New System.Drawing.Point(13, 19)
        Me.chkDeviceCatalogScan.Name = "chkDeviceCatalogScan"
        Me.chkDeviceCatalogScan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDeviceCatalogScan.Size = New System.Drawing.Size(231, 25)
        Me.chkDeviceCatalogScan.TabIndex = 12
        Me.chkDeviceCatalogScan.Text = "Scan in eigenem Prozess ausführen"
        Me.chkDeviceCatalogScan.UseVisualStyleBackColor = False
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(610, 364)
        Me.Controls.Add(Me.frameDeviceCatalog)
        Me.Controls.Add(Me.frameProgramStart)
        Me.Controls.Add(Me.frameDiagnosisScan)
        Me.Controls.Add(Me.panelButtons)
        Me.Controls.Add(Me.frameErrorMessage)
        Me.Controls.Add(Me.frameProject)
        Me.Controls.Add(Me.frameLanguage)
        Me.Controls.Add(Me.frameProgram)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(280, 143)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Optionen"
        Me.frameProject.ResumeLayout(False)
        Me.frameLanguage.ResumeLayout(False)
        Me.frameErrorMessage.ResumeLayout(False)
        Me.frameProgram.ResumeLayout(False)
        Me.panelButtons.ResumeLayout(False)
        Me.frameDiagnosisScan.ResumeLayout(False)
        CType(Me.numericUpDownTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameProgramStart.ResumeLayout(False)
        Me.frameProgramStart.PerformLayout()
        Me.frameDeviceCatalog.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents frameDeviceCatalog As System.Windows.Forms.GroupBox
    Public WithEvents chkDeviceCatalogScan As System.Windows.Forms.CheckBox
#End Region
End Class
End Namespace
