' Runs a list of asynchronous action providers one after another in a modal dialog and shows one
' state row per provider. The constructor builds the rows, and StartAction shows the dialog.
' OnLoad enables a timer whose tick starts the next provider through BeginStartAction.
' StartAction_Callback moves back to the GUI thread, records the provider's result and marks its
' row. It then either re-enables the timer for the next provider or closes the form. The shared
' m_ActiveIndex ties the rows, the providers and the cancel button to the provider that is
' currently running.
Imports System.Collections.ObjectModel
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports JALREFEN.Exceptions
Imports System.Windows.Forms

Imports JALREFEN
Imports PWUtil5

Namespace QuaneVel
Public Class frmAsyncAction
    Inherits frmBaseForm

    ''' <summary>
    ''' Providers in run order; this collection is zero-based, so the running provider is at
    ''' m_ActiveIndex - 1.
    ''' </summary>
    Private m_ProviderCol As ReadOnlyCollection(Of IQuaneVelAsyncActionProvider)
    Private m_Title As String
    ''' <summary>
    ''' State rows in provider order, looked up with m_ActiveIndex itself, which starts at 1 for the
    ''' first provider.
    ''' </summary>
    Private m_StateCol As clsCollection
    ''' <summary>
    ''' 0 until the first tick, then the 1-based position of the provider that was started last.
    ''' </summary>
    Private m_ActiveIndex As Integer
    Private m_Language As clsControlLanguageHelper
    Private m_Cancel As Boolean = False
    ''' <summary>
    ''' Handle from the latest BeginStartAction call, handed to CancelAction when the user cancels.
    ''' </summary>
    Private m_Result As IAsyncResult = Nothing
    Private m_Refid As String
    ''' <summary>
    ''' Combined result of all providers that have finished; StartAction returns it once the dialog
    ''' closes.
    ''' </summary>
    Private m_Success As Boolean = False

    Public Function StartAction(ByVal refid As String) As Boolean

        m_Refid = refid
        ' Blocks until the callback closes the form after the last provider or after a cancel.
        ShowDialog(MainForm)

        Return m_Success

    End Function


    Public Sub New(ByVal title As String, ByVal actioncol As ReadOnlyCollection(Of IQuaneVelAsyncActionProvider))

        m_Title = title

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Bases the form font on the system menu font in regular style.
        Font = New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont, FontStyle.Regular)

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Text = title

        m_StateCol = New clsCollection

        Dim OneCtrl As ctrlLoadActionState = Nothing
        Dim CountHeight As Integer = 0

        m_ProviderCol = actioncol

        ' Stacks one row per provider from the top of pnlTop; each row starts where the previous
        ' rows' heights end.
        For Each OneProvider As IQuaneVelAsyncActionProvider In m_ProviderCol

            OneCtrl = New ctrlLoadActionState
            m_StateCol.Add(OneCtrl)

            pnlTop.Controls.Add(OneCtrl)
            OneCtrl.Location = New System.Drawing.Point(0, CountHeight)
            CountHeight += OneCtrl.Height

            OneCtrl.SetCaption(OneProvider.Caption)

        Next

        ' Width comes from the last row created; height is the stacked rows plus the button panel.
        ClientSize = New System.Drawing.Size(OneCtrl.Width, pnlButtons.Height + CountHeight)
        lblStatus.Width = ClientSize.Width - lblStatus.Left - 4
        btCancel.Left = ClientSize.Width - btCancel.Width - 4

        m_Language = New clsControlLanguageHelper(MainLanguage, Me)

    End Sub


    ''' <summary>
    ''' Returns False once the user has confirmed cancelling, and True otherwise.
    ''' </summary>
    Public Function OnProgress(ByVal progress As Single, ByVal state As String) As Boolean

        Dim retval As Boolean

        If m_Cancel Then
            retval = False
        Else
            retval = True
        End If

        Return retval

    End Function

    Private Sub SetStateText(ByVal message As String)

        With lblStatus

            .Text = message
            ' Refresh repaints the label right away, so the text shows while the action is still
            ' running.
            .Refresh()
            DoEvents()

        End With

    End Sub


    Private Sub SetLanguage()

        m_Language.Update()

    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click

        Try
            PWDebug.TraceIn()

            ' The action is cancelled only after the user confirms with OK.
            If ShowMessage(MSG_CANCEL_ACTION, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_OKCANCEL, , Me.Text) = QuaneVelEnumMessageReturn.ID_MSGRC_OK Then

                Dim ActiveProvider As IQuaneVelAsyncActionProvider = m_ProviderCol.Item(m_ActiveIndex - 1)
                With ActiveProvider
                    If ActiveProvider IsNot Nothing Then

                        .CancelAction(m_Result)

                    End If
                End With

                ' Stops the chain: the next callback sees this flag and closes the form instead of
                ' starting another provider.
                m_Cancel = True

            End If

            PWDebug.TraceOut()

        Catch ex As Exception

            PWDebug.ShowException(ex)

        End Try

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        Try
            PWDebug.TraceIn()

            SetLanguage()

            m_ActiveIndex = 0
            ' The first provider starts from the timer tick, not from inside OnLoad.
            timStartAction.Enabled = True       ' Timer in Gang setzen

            PWDebug.TraceOut()

        Catch ex As Exception

            PWDebug.ShowException(ex)

        End Try

        MyBase.OnLoad(e)
    End Sub

    Private Sub timStartAction_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timStartAction.Tick

        Try
            PWDebug.TraceIn()

            ' Keeps the timer from firing again while the provider runs; the callback re-enables
            ' it for the next one.
            timStartAction.Enabled = False        ' Timer sofort erst einmal wieder AUS

            m_ActiveIndex += 1
            CType(m_StateCol.Item(m_ActiveIndex), ctrlLoadActionState).SetState(ctrlLoadActionState.PROVIDER_STATE.ACTIVE)

            Dim ActiveProvider As IQuaneVelAsyncActionProvider = m_ProviderCol.Item(m_ActiveIndex - 1)
            With ActiveProvider
                ' Status messages from this provider reach the label until the callback removes
                ' the handler.
                AddHandler .MessageEvent, AddressOf MessageEvent
                ' The provider is passed as the async state so the callback can get it back
                ' without an index.
                m_Result = .BeginStartAction(New AsyncCallback(AddressOf StartAction_Callback), ActiveProvider)
            End With

            PWDebug.TraceOut()

        Catch ex As Exception

            PWDebug.ShowException(ex)

        End Try

    End Sub

    Private Sub StartAction_Callback(ByVal result As IAsyncResult)

        Try
            PWDebug.TraceIn()

            If PWPOUiKernel.GUIThreadInvoker.InvokeRequired Then
                ' Calls back into this method on the GUI thread with the same result, because the
                ' rows and label are updated below.
                PWPOUiKernel.GUIThreadInvoker.BeginInvoke(New AsyncCallback(AddressOf StartAction_Callback), New Object() {result})
            Else
                Dim actionResult As AsyncResult(Of Boolean) = result
                Dim success As Boolean = False
                Dim provider As IQuaneVelAsyncActionProvider = actionResult.AsyncState

                Try
                    ' A user cancel or a user message counts as failure; any other exception is
                    ' shown and success stays False.
                    success = actionResult.EndInvoke

                Catch ex As QuaneVelExceptionUserCancel
                    success = False
                Catch ex As QuaneVelExceptionUserMessage
                    ShowMessage(ex.Message, QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0)
                    success = False
                Catch ex As Exception
                    PWDebug.ShowException(ex)
                End Try

                RemoveHandler provider.MessageEvent, AddressOf MessageEvent

                ' The first provider sets the result, and later ones AND into it. For True, False,
                ' True the combined value becomes True, then False, and stays False.
                If m_ActiveIndex = 1 Then
                    m_Success = success
                Else
                    m_Success = m_Success And success
                End If

                SetStateText("")

                ' Abschluss des Funktionsaufrufes für Provider
                '---------------------------------------------
                If m_ActiveIndex > 0 Then

                    Dim ReducerState As ctrlLoadActionState.PROVIDER_STATE

                    If success Then
                        ReducerState = ctrlLoadActionState.PROVIDER_STATE.FINISHED_SUCCESS
                    Else
                        ReducerState = ctrlLoadActionState.PROVIDER_STATE.FINISHED_FAILED
                    End If
                    CType(m_StateCol.Item(m_ActiveIndex), ctrlLoadActionState).SetState(ReducerState)

                End If

                ' nächsten Provider aktiveren, wenn vorhanden oder Cancel nicht gedrückt wurde
                '----------------------------------------------------------------------------
                If Not m_Cancel And m_ActiveIndex < m_ProviderCol.Count Then

                    timStartAction.Enabled = True

                Else

                    ' Reducer schließen. Fertig.
                    Me.Close()

                End If
            End If

            PWDebug.TraceOut()

        Catch ex As Exception

            PWDebug.ShowException(ex)

        End Try

    End Sub


    Public Sub MessageEvent(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventMessageArgs)

        Try
            PWDebug.TraceIn()

            If PWPOUiKernel.GUIThreadInvoker.InvokeRequired Then
                ' Reposts the call with the same sender and arguments so the label is only changed
                ' on the GUI thread.
                PWPOUiKernel.GUIThreadInvoker.BeginInvoke(New EventHandler(Of JALREFEN.EventArgs.QuaneVelEventMessageArgs)(AddressOf MessageEvent), New Object() {sender, e})
            Else
                SetStateText(e.Message)
            End If

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub


End Class
End Namespace
