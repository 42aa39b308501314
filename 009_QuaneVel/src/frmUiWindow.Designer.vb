Namespace QuaneVel
Partial Class frmUiWindow
    Inherits frmPWStdForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
            ' registration
            ' Abmeldung von der Sprachbeobachtung.
            If MainLanguage IsNot Nothing Then
                MainLanguage.Remove(Me)
            End If

            m_PWCtrl = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUiWindow))
        Me.SuspendLayout()
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(940, 347)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUiWindow"
        Me.ShowInTaskbar = False
        Me.Text = "QuaneVel Window"
        '
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
