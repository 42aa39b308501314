' Draws two pseudo LEDs that blink in turn. Each Toggle call flips one shared flag and repaints at
' once, and OnPaint draws the pair through DrawLED with opposite states.
Namespace QuaneVel
''' <summary>
''' Ein Pseudo-LED, der gezeichnet wird.
''' </summary>
Partial Public Class ctrlLEDIndicator

    Public Sub New()
        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Diameter = 10

    End Sub

#Region " Methods "

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As System.Drawing.Graphics = e.Graphics
        Dim iWidth As Long, iHeight As Long

        iHeight = Me.Height
        iWidth = Me.Width
        ' Both LEDs are centred vertically and placed about a quarter of the width. For a 40 by 20
        ' control with diameter 10, the first lands at x 3 and the second at x 17, both at y 5.
        Try
            g.Clear(Me.BackColor)
            'paint first led
            DrawLED(g, CLng((iWidth / 2 - m_Diameter) / 2 - 2), CLng(iHeight / 2 - m_Diameter / 2), m_ToggleFlag)
            'paint second led
            DrawLED(g, CLng((iWidth / 2 + m_Diameter) / 2 + 2), CLng(iHeight / 2 - m_Diameter / 2), Not m_ToggleFlag)
        Catch
        End Try
    End Sub

#End Region

#Region " Properties "

    Private m_Diameter As Long
    Private m_ToggleFlag As Boolean

#End Region

#Region " Friend-Methods "

    Friend Sub Toggle()
        Try
            m_ToggleFlag = Not m_ToggleFlag
            Me.Refresh()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Draws a black disc of the full diameter, then a disc two pixels smaller and inset by one,
    ''' leaving a one-pixel black rim. A true flag fills the inner disc with BackColor so the LED
    ''' looks off; false fills it green.
    ''' </summary>
    Private Sub DrawLED(ByVal graphic As System.Drawing.Graphics, ByVal x As Long, ByVal y As Long, ByVal backgroundflag As Boolean)
        Dim brush As System.Drawing.Brush
        Dim objRectangle As Rectangle
        brush = New SolidBrush(Color.Black)
        objRectangle = New Rectangle(0, 0, CInt(m_Diameter), CInt(m_Diameter))
        objRectangle.Offset(CInt(x), CInt(y))
        'draw outer frame
        graphic.FillEllipse(brush, objRectangle)
        brush.Dispose()
        If backgroundflag = True Then
            brush = New SolidBrush(Me.BackColor)
        Else
            brush = New SolidBrush(Color.Green)
        End If
        objRectangle = New Rectangle(0, 0, CInt(m_Diameter - 2), CInt(m_Diameter - 2))
        objRectangle.Offset(CInt(x + 1), CInt(y + 1))
        'draw inner ellipse (LED)
        graphic.FillEllipse(brush, objRectangle)
        brush.Dispose()
    End Sub

#End Region

End Class
End Namespace
