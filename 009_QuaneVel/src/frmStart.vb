' Shows a splash window sized to its background image, optionally enlarged to print a "supported
' by" line and the company name beneath the image. The constructor reserves the extra strip, and
' OnPaintBackground draws into it whenever CompanyStr is non-empty. On load the form positions
' itself over StartForm, shows a wait cursor until closing, and asynchronously notifies the
' caller's window-loaded callback. Progress requests go through BeginProgress/EndProgress, which
' run ActionProgress through AsyncResultFactory.
Imports PWUtil5

Namespace QuaneVel
Partial Friend Class frmStart
    Inherits frmPWStdForm

	Public Sub New(ByVal id As String, ByVal quanevelwindow As Boolean, ByVal invokeid As String, ByVal windowloadedcallback As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventWindowArgs))
        MyBase.New(id, quanevelwindow, False, PWPOUiKernel, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "")

        Me.InitializeComponent()
        Me.Font = New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont, Drawing.FontStyle.Regular)

        Me.m_InvokeId = invokeid
        Me.m_WindowloadedCallback = windowloadedcallback

        Me.Icon = clsResources.QuaneVelIcon

        Me.BackgroundImage = clsResources.QuaneVelSplash

        ' S1215
        ' calculate height for splash screen to consider company name under supported by 
        Dim iHeight As Integer = 0

        ' Reserves two text lines at 17pt Arial height; if GetHeight returned 26.8, iHeight would
        ' be CInt(53.6) = 54 pixels.
        If CompanyStr <> "" Then
            Try
                Using font As New Drawing.Font("ARIAL", 17, FontStyle.Regular)
                iHeight = CInt(font.GetHeight * 2)
                End Using
            Catch
                ' Clearing CompanyStr when the font cannot be created also stops OnPaintBackground
                ' from trying to draw the company text.
                CompanyStr = ""
            End Try
        End If

        ' The form matches the image exactly, plus the reserved strip below it, which stays 0 when
        ' there is no company text.
        Me.Width = Me.BackgroundImage.Width
        Me.Height = Me.BackgroundImage.Height + iHeight

    End Sub

#Region "IQuaneVelForm Member"

    Friend Overrides ReadOnly Property ControlId() As String
        Get
            ' The id is read through the IQuaneVelDescriptor interface view of this same form.
            Return DirectCast(Me, JALREFEN.Interfaces.IQuaneVelDescriptor).Id
        End Get
    End Property

    Public Overrides ReadOnly Property WindowTyp() As JALREFEN.Enumerations.QuaneVelEnumWindowTyp
        Get
            Return JALREFEN.Enumerations.QuaneVelEnumWindowTyp.ID_WINDOW_APPLICATION
        End Get
    End Property

    Private Sub ActionProgress(ByVal state As Object)
        Try
            PWDebug.TraceIn()

            Dim oResult As Boolean = False

            ' The state is the ActionParameterResult2 built in BeginProgress; its AsyncResult is
            ' the AsyncResult(Of Boolean) created there around the caller's callback and state.
            Dim asyncResult As AsyncResult(Of Boolean) = TryCast(CType(TryCast(state, ActionParameterResult2(Of Single, String)), ActionParameter).AsyncResult, AsyncResult(Of Boolean))
            Dim exp As Exception = Nothing

            Try
                oResult = True
            Catch ex As Exception
                exp = ex
            End Try

            ' Success completes with the Boolean result; an exception is passed through the
            ' AsyncResultNoResult base so the factory can surface it at the end call.
            If (exp Is Nothing) Then
                asyncResult.SetAsCompleted(oResult, False)
            Else
                CType(asyncResult, AsyncResultNoResult).SetAsCompleted(exp, False)
            End If
            PWDebug.TraceOut(Nothing)
        Catch ex As System.Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private m_Progress As Single = 0.0
    Private m_StateText As String = ""
    Public Overrides Function BeginProgress(ByVal progress As Single, ByVal statetext As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult
        ' Callers must pair this with EndProgress on the returned IAsyncResult; ActionProgress is
        ' the WaitCallback the factory runs.
        Return AsyncResultFactory.StartAction(New ActionParameterResult2(Of Single, String)(New AsyncResult(Of Boolean)(callback, state), "", progress, statetext), New Threading.WaitCallback(AddressOf ActionProgress))
    End Function

    Public Overrides Sub EndProgress(ByVal asyncResult As IAsyncResult)
        ' The factory finishes the Boolean action started by BeginProgress.
        AsyncResultFactory.EndActionBool(asyncResult)
    End Sub

#End Region

    ''' <summary>
    ''' Set once by the constructor and invoked in OnLoad with m_InvokeId.
    ''' </summary>
    Private m_WindowloadedCallback As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventWindowArgs) = Nothing
    Private m_InvokeId As String = ""

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' The wait cursor stays until OnClosed restores the default.
        Cursor.Current = Cursors.WaitCursor

        ' Overlays the start form's position only when a different form is the start form.
        If Not StartForm Is Nothing And StartForm IsNot Me Then
            Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Me.Location = StartForm.Location
        End If
        Me.WindowState = FormWindowState.Normal
        If Not Me.m_WindowloadedCallback Is Nothing Then
            ' BeginInvoke runs the callback asynchronously, so loading is not blocked; the args
            ' carry the invoke id and this form.
            Me.m_WindowloadedCallback.BeginInvoke(Me, New JALREFEN.EventArgs.QuaneVelEventWindowArgs(Me.m_InvokeId, Me), Nothing, Nothing)
        End If
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
        Cursor.Current = Cursors.Default
    End Sub

    ' S1222
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)

        ' Holding Ctrl on either key down or key up sets DefaultViewFlag; nothing here clears it.
        If e.Control Then
            DefaultViewFlag = True
        End If
    End Sub

    ' S1222
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)

        If e.Control Then
            DefaultViewFlag = True
        End If
    End Sub

    ' S1215
    ' adds company information to the splash screen
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaintBackground(e)

        If CompanyStr <> "" Then

            Dim font As Drawing.Font = Nothing
            Dim b As Drawing.Brush = Nothing

            Try
                Dim g As Graphics = e.Graphics

                Dim iHeight As Integer = 0

                If CompanyStr <> "" Then
                    font = New Drawing.Font("ARIAL", 17, FontStyle.Regular)
                    Dim oSize As Drawing.SizeF = g.MeasureString(CompanyStr, font)
                    ' Line spacing uses 90% of the measured string height.
                    iHeight = CInt(0.9 * oSize.Height)
                End If

                If CompanyStr <> "" Then
                    Using format As New StringFormat()
                    Dim rect As New RectangleF()
                    b = New SolidBrush(clsResources.QuaneVelSupportedByColor)

                    format.Alignment = StringAlignment.Near
                    format.LineAlignment = StringAlignment.Near

                    ' The first line starts at the bottom edge of the image, inside the strip
                    ' reserved by the constructor.
                    rect = New RectangleF(0, Me.BackgroundImage.Height, Me.BackgroundImage.Width, iHeight)
                    g.DrawString("supported by", font, b, rect, format)

                    ' The company name goes one line spacing below "supported by".
                    rect.Y += iHeight
                    g.DrawString(CompanyStr, font, b, rect, format)
                    End Using
                End If

            Catch ex As Exception
            Finally
                ' Exceptions are swallowed so painting continues, and the finally block disposes
                ' the font and brush either way.
                If font IsNot Nothing Then
                    font.Dispose()
                    font = Nothing
                End If

                If b IsNot Nothing Then
                    b.Dispose()
                    b = Nothing
                End If
            End Try

        End If

    End Sub

End Class
End Namespace
