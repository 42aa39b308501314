Namespace QuaneVel
Partial Class frmPWBaseForm
#Region "Windows Form-Designer generated code "
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
			If Not (mPWBase Is Nothing) Then
				mPWBase.Dispose()
			End If
			PWPO.RemoveWindow(Me)
		End If

		mPWBase = Nothing
		mPWBaseInfo = Nothing
		mPWBaseDesc = Nothing
		mSource = Nothing
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
		Me.ClientSize = New System.Drawing.Size(350, 314)
		DirectCast(Me, System.Windows.Forms.Control).Name = "frmPWStdForm"
		DirectCast(Me, System.Windows.Forms.Form).Text = "Form1"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents timLoad As System.Windows.Forms.Timer
#End Region
End Class
End Namespace
