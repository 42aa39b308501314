Namespace QuaneVel
Partial Public Class ctrlLoadActionState
    Inherits System.Windows.Forms.UserControl

#Region " Código generado por el Diseñador de Windows Forms "

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ctrlLedIndicator As QuaneVel.ctrlLEDIndicator
    Friend WithEvents timLED As System.Windows.Forms.Timer
    Friend WithEvents picAction As System.Windows.Forms.PictureBox
    Friend WithEvents lblAction As System.Windows.Forms.Label
    Friend WithEvents picDone As System.Windows.Forms.PictureBox

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse usando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlLoadActionState))
        Me.picAction = New System.Windows.Forms.PictureBox()
        Me.ctrlLedIndicator = New QuaneVel.ctrlLEDIndicator()
        Me.lblAction = New System.Windows.Forms.Label()
        Me.timLED = New System.Windows.Forms.Timer(Me.components)
        Me.picDone = New System.Windows.Forms.PictureBox()
        CType(Me.picAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picAction
        '
        Me.picAction.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.picAction.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picAction.Location = New System.Drawing.Point(4, 4)
        Me.picAction.Name = "picAction"
        Me.picAction.Size = New System.Drawing.Size(36, 36)
        Me.picAction.TabIndex = 0
        Me.picAction.TabStop = False
        '
        'ctrlLedIndicator
        '
        Me.ctrlLedIndicator.Location = New System.Drawing.Point(9, 12)
        Me.ctrlLedIndicator.Name = "ctrlLedIndicator"
        Me.ctrlLedIndicator.Size = New System.Drawing.Size(28, 20)
        Me.ctrlLedIndicator.TabIndex = 10
        Me.ctrlLedIndicator.Visible = False
        '
        'lblAction
        '
        Me.lblAction.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.lblAction.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAction.Location = New System.Drawing.Point(44, 4)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(424, 36)
        Me.lblAction.TabIndex = 11
        Me.lblAction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'timLED
        '
        Me.timLED.Interval = 300
        '
        'picDone
        '
        Me.picDone.Image = CType(resources.GetObject("picDone.Image"), System.Drawing.Image)
        Me.picDone.Location = New System.Drawing.Point(8, 8)
        Me.picDone.Name = "picDone"
        Me.picDone.Size = New System.Drawing.Size(28, 28)
        Me.picDone.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picDone.TabIndex = 12
        Me.picDone.TabStop = False
        Me.picDone.Visible = False
        '
        'ctrlLoadActionState
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.Controls.Add(Me.lblAction)
        Me.Controls.Add(Me.ctrlLedIndicator)
        Me.Controls.Add(Me.picDone)
        Me.Controls.Add(Me.picAction)
        Me.Name = "ctrlLoadActionState"
        Me.Size = New System.Drawing.Size(472, 44)
        CType(Me.picAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
