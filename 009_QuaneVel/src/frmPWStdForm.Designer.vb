Imports PWUtil5

Namespace QuaneVel
Partial Public Class frmPWStdForm
    Inherits PWUtil5.frmBaseForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            PWDebug.RemoveDescriptorObject(Me)

            If (Not (components Is Nothing)) Then
                components.Dispose()
            End If

            If m_QuaneVelWindow Then

                If m_bIsLoaded AndAlso PWPO IsNot Nothing Then
                    PWPO.RemoveWindow(Me)
                End If
            End If

            If m_PWBase IsNot Nothing Then
                m_PWBase.Dispose()
            End If
        End If
        m_PWBase = Nothing
        m_PWBaseInfo = Nothing
        m_PWBaseDesc = Nothing

        m_Source = Nothing

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents timLoad As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.timLoad = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'timLoad
        '
        Me.timLoad.Interval = 1
        '
        'frmPWStdForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 314)
        MyBase.Name = "frmPWStdForm"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
