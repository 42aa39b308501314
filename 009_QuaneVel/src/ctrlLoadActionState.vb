' Shows one load step as a row with a caption and a state marker. In ACTIVE, the blinking LED
' control appears and the timer toggles it on each tick; both finished states show the done
' picture instead. The LED, caption and picture share one background colour.
Namespace QuaneVel
Partial Public Class ctrlLoadActionState

#Region " PROVIDER_STATE "
    Public Enum PROVIDER_STATE
        WAITING = 0
        ACTIVE = 1
        FINISHED_SUCCESS = 2
        FINISHED_FAILED = 3
    End Enum
#End Region

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitComponent

    End Sub

#Region " Members "

#Region "Color constants"
    ' colors
    Private CACTIVE_BACKCOLOR As System.Drawing.Color = System.Drawing.Color.FromArgb(226, 229, 237)
    ' Green: 
    Private CFINISHED_BACKCOLOR As System.Drawing.Color = System.Drawing.Color.FromArgb(220, 243, 225)

#End Region

#End Region

#Region "Methods"
    Friend Sub SetCaption(ByVal caption As String)
        Me.lblAction.Text = caption
    End Sub

    ''' <summary>
    ''' Everything is hidden and the timer stopped first, so WAITING, or any unlisted value, ends
    ''' with no marker and stateColor left at the default Color value.
    ''' </summary>
    Friend Sub SetState(ByVal state As PROVIDER_STATE)
        ctrlLedIndicator.Visible = False
        Me.picDone.Visible = False
        Me.timLED.Enabled = False
        Dim stateColor As Color
        Select Case state
            Case PROVIDER_STATE.ACTIVE
                Me.ctrlLedIndicator.Visible = True
                Me.ctrlLedIndicator.BringToFront()
                Me.timLED.Enabled = True
                stateColor = CACTIVE_BACKCOLOR
            Case PROVIDER_STATE.FINISHED_SUCCESS, PROVIDER_STATE.FINISHED_FAILED
                Me.picDone.Visible = True
                Me.picDone.BringToFront()
                stateColor = CFINISHED_BACKCOLOR
        End Select
        Me.ctrlLedIndicator.BackColor = stateColor
        Me.lblAction.BackColor = stateColor
        Me.picAction.BackColor = stateColor

        Me.Refresh()
    End Sub

#End Region

#Region "Events"

    Private Sub timLED_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timLED.Tick
        Me.ctrlLedIndicator.Toggle()
    End Sub

    ''' <summary>
    ''' Before the base Load runs, picDone is made square and the caption is moved to its right
    ''' edge. With Width 200, picDone.Left 4 and height 16, the caption starts at 20 and is 172
    ''' wide.
    ''' </summary>
    Protected Overloads Overrides Sub OnLoad(ByVal e As System.EventArgs)
        If Me.picDone.Height <> Me.picDone.Width Then
            Me.picDone.Width = Me.picDone.Height
            Me.lblAction.Left = Me.picDone.Left + Me.picDone.Width
            Me.lblAction.Width = Me.Width - (2 * Me.picDone.Left) - Me.lblAction.Left
        End If
        MyBase.OnLoad(e)
    End Sub

#End Region

End Class
End Namespace
