Namespace QuaneVel

    Partial Class frmProgress

#Region "Dispose()"

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                If Me.m_CancelTokenSource IsNot Nothing Then
                    SyncLock m_LockObject
                        Me.m_CancelTokenSource.Dispose()
                        Me.m_CancelTokenSource = Nothing
                    End SyncLock
                End If

                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
            Me.m_CancelTokenSource = Nothing
            Me.m_Language = Nothing
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region " Windows Form Designer-generierter Code "

        'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        Private components As System.ComponentModel.IContainer

        Public WithEvents btCancel As System.Windows.Forms.Button
        Public WithEvents lblState As System.Windows.Forms.Label
        Friend WithEvents ctrlLedIndicator As QuaneVel.ctrlLEDIndicator
        Friend WithEvents lblPercent As System.Windows.Forms.Label
        Public WithEvents lblActionActive As System.Windows.Forms.Label
        Friend WithEvents timIndicator As System.Windows.Forms.Timer

        'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        '        Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        '        Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        <DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.btCancel = New System.Windows.Forms.Button()
            Me.lblState = New System.Windows.Forms.Label()
            Me.ctrlLedIndicator = New QuaneVel.ctrlLEDIndicator()
            Me.lblActionActive = New System.Windows.Forms.Label()
            Me.lblPercent = New System.Windows.Forms.Label()
            Me.timIndicator = New System.Windows.Forms.Timer(Me.components)
            Me.SuspendLayout()
            '
            'btCancel
            '
            Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btCancel.BackColor = System.Drawing.SystemColors.Control
            Me.btCancel.Cursor = System.Windows.Forms.Cursors.Arrow
            Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btCancel.ForeColor = System.Drawing.SystemColors.ControlText
            Me.btCancel.Location = New System.Drawing.Point(220, 62)
            Me.btCancel.Name = "btCancel"
            Me.btCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.btCancel.Size = New System.Drawing.Size(80, 22)
            Me.btCancel.TabIndex = 6
            Me.btCancel.Text = "&Abbruch"
            Me.btCancel.UseVisualStyleBackColor = False
            '
            'lblState
            '
            Me.lblState.BackColor = System.Drawing.SystemColors.Control
            Me.lblState.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblState.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblState.Location = New System.Drawing.Point(6, 6)
            Me.lblState.Name = "lblState"
            Me.lblState.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblState.Size = New System.Drawing.Size(293, 14)
            Me.lblState.TabIndex = 7
            Me.lblState.Text = "Status"
            Me.lblState.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'ctrlLedIndicator
            '
            Me.ctrlLedIndicator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.ctrlLedIndicator.Location = New System.Drawing.Point(6, 60)
            Me.ctrlLedIndicator.Name = "ctrlLedIndicator"
            Me.ctrlLedIndicator.Size = New System.Drawing.Size(32, 26)
            Me.ctrlLedIndicator.TabIndex = 9
            '
            'lblActionActive
            '
            Me.lblActionActive.BackColor = System.Drawing.SystemColors.Control
            Me.lblActionActive.Cursor = System.Windows.Forms.Cursors.Default
            Me.lblActionActive.ForeColor = System.Drawing.SystemColors.ControlText
            Me.lblActionActive.Location = New System.Drawing.Point(6, 26)
            Me.lblActionActive.Name = "lblActionActive"
            Me.lblActionActive.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.lblActionActive.Size = New System.Drawing.Size(294, 30)
            Me.lblActionActive.TabIndex = 10
            Me.lblActionActive.Text = "QuaneVel Aktion aktiv. Bitte haben Sie einen Moment Geduld."
            Me.lblActionActive.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'lblPercent
            '
            Me.lblPercent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lblPercent.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblPercent.Location = New System.Drawing.Point(36, 68)
            Me.lblPercent.Name = "lblPercent"
            Me.lblPercent.Size = New System.Drawing.Size(58, 15)
            Me.lblPercent.TabIndex = 11
            Me.lblPercent.Tag = "NOLANG"
            '
            'timIndicator
            '
            Me.timIndicator.Enabled = True
            '
            'frmProgress
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.AutoSize = True
            Me.ClientSize = New System.Drawing.Size(304, 89)
            Me.ControlBox = False
            Me.Controls.Add(Me.btCancel)
            Me.Controls.Add(Me.lblPercent)
            Me.Controls.Add(Me.lblActionActive)
            Me.Controls.Add(Me.ctrlLedIndicator)
            Me.Controls.Add(Me.lblState)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmProgress"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "QuaneVel"
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
