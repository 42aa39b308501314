' Shows a non-modal progress indicator hosted by MainForm and exposes it through the asynchronous
' Begin/End window interface. Each Begin call wraps its arguments and a new AsyncResult(Of
' Boolean) in an action parameter and hands the matching Action method to
' AsyncResultFactory.StartAction. The Action method does the work, raises its event and completes
' the result. MainForm creates the progress control asynchronously, so GetProgressCtrl fetches it
' lazily, and a one-shot timer retries pushing progress or removing the control until the control
' exists. Progress values, the destroy flag and the control reference are shared between callers
' and the timer under SyncLock Me.
Imports JALREFEN.Interfaces
Imports JALREFEN.Exceptions
Imports PWUtil5


Namespace QuaneVel
Public Class clsNonModalProgressWindow
    Inherits clsPWBase
    Implements IQuaneVelWindow
    ''' <summary>
    ''' Signature handed to the GUI thread invoker so that DoUnload runs on that thread.
    ''' </summary>
    Private Delegate Sub InvokeDelegate()

    ''' <summary>
    ''' Pending result of MainForm.CreateProgress, cleared once the control has been obtained, so a
    ''' non-Nothing value means the control is still outstanding.
    ''' </summary>
    Private m_CreateProcessAysncResult As IAsyncResult
    Private m_ProgressCtrl As ctrlProgress
    Private m_Source As IQuaneVelDescriptor
    ''' <summary>
    ''' Only the latest progress value and state text are kept, so a deferred update shows whatever
    ''' pair was stored last.
    ''' </summary>
    Private m_Progress As Single
    Private m_State As String
    ''' <summary>
    ''' Set by DoUnload when the control did not exist yet; it makes UpdateProgress remove the
    ''' control instead of updating it.
    ''' </summary>
    Private m_DestroyProgress As Boolean = False
    Private m_Caption As String = ""
    ''' <summary>
    ''' Exists only when ShowProgressWindow is on; it starts disabled and is re-armed each time with
    ''' a single due time and no period, so every run is one-shot.
    ''' </summary>
    Private m_Timer As Threading.Timer = Nothing

#Region "Event"
    Event Loaded(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventBaseArgs) Implements IQuaneVelWindow.LoadedEvent
    Event SetCaption(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements IQuaneVelWindow.SetCaptionEvent
    Event Show(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements IQuaneVelWindow.ShowEvent
    Event Unload(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements IQuaneVelWindow.UnloadEvent
    Event UnloadValid(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs) Implements IQuaneVelWindow.UnloadValidEvent
#End Region

    Public Sub New(ByVal source As IQuaneVelDescriptor, ByVal title As String)
        MyBase.New()
        m_Source = source
        m_ProgressCtrl = Nothing
        ' Control creation is started here but not waited for; GetProgressCtrl collects the result
        ' later.
        m_CreateProcessAysncResult = MainForm.CreateProgress(Me.IQuaneVelDescriptor_id, title)
        If ProgramParameterShowProgressWindow.Value Then
            m_Timer = New Threading.Timer(Sub(o) UpdateProgress(), Nothing, -1, -1)
        End If

        Me.OnLoaded()
    End Sub
    Private Sub OnLoaded()
        RaiseEvent Loaded(Me, New JALREFEN.EventArgs.QuaneVelEventBaseArgs())
    End Sub

    ''' <summary>
    ''' Timer callback: if the control exists, it stops the timer and either pushes the stored
    ''' values or, with an unload pending, removes the control and disposes the window; otherwise it
    ''' re-arms itself for 1000 ms, polling until the control appears.
    ''' </summary>
    Private Sub UpdateProgress()
        SyncLock Me
            Dim progresscontrol As ctrlProgress = Me.GetProgressCtrl
            If Not (progresscontrol Is Nothing) Then
                m_Timer.Change(-1, -1)
                If Not m_DestroyProgress Then
                    m_ProgressCtrl.SetProgress(m_Progress, m_State)
                    MainForm.SetProgress(Me.IQuaneVelDescriptor_id, m_Progress)
                Else
                    MainForm.RemoveProgress(Me.IQuaneVelDescriptor_id, m_ProgressCtrl)
                    m_ProgressCtrl = Nothing
                    Me.Dispose()
                End If
            Else
                If Not m_Timer Is Nothing Then
                    m_Timer.Change(1000, -1)
                End If
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Fetches from the pending creation result only while ShowProgressWindow is on; once fetched
    ''' it stamps the window id and drops the pending result, so later calls just return the cached
    ''' control, which stays Nothing until it is ready.
    ''' </summary>
    Private Function GetProgressCtrl() As ctrlProgress
        If ProgramParameterShowProgressWindow.Value Then
            If m_ProgressCtrl Is Nothing And Not m_CreateProcessAysncResult Is Nothing Then
                m_ProgressCtrl = MainForm.GetProgress(m_CreateProcessAysncResult)
                If Not m_ProgressCtrl Is Nothing Then
                    m_ProgressCtrl.WindowId = CType(Me, IQuaneVelDescriptor).Id
                    m_CreateProcessAysncResult = Nothing
                End If
            End If
        End If
        Return m_ProgressCtrl
    End Function

#Region "Caption"
    ''' <summary>
    ''' In each Action method, work errors land in failure, the event reports success and failure,
    ''' and the async result completes with the Boolean or, through AsyncResultNoResult, with the
    ''' exception; an exception from an event handler is only shown, so the caller's result still
    ''' completes.
    ''' </summary>
    Private Sub ActionSetCaption(ByVal state As Object)
        Try
            PWDebug.TraceIn()
            Dim success As Boolean = False
            Dim input As ActionParameterResult1(Of String) = TryCast(state, ActionParameterResult1(Of String))
            Dim asyncresult As AsyncResult(Of Boolean) = TryCast(CType(input, ActionParameter).AsyncResult, AsyncResult(Of Boolean))
            Dim failure As Exception = Nothing
            Try
                ' Without a ready control the caption is dropped, but the call still reports
                ' success.
                If Not Me.GetProgressCtrl Is Nothing Then
                    m_ProgressCtrl.Caption = input.Result1
                End If
                success = True
            Catch ex As Exception
                failure = ex
            End Try
            Try
                RaiseEvent SetCaption(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(CType(input, ActionParameter).InvokeId, success, failure))
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
            If failure Is Nothing Then
                asyncresult.SetAsCompleted(success, False)
            Else
                CType(asyncresult, AsyncResultNoResult).SetAsCompleted(failure, False)
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Packs invokeid and caption with an AsyncResult carrying callback and state; ActionSetCaption
    ''' reads them back with TryCast.
    ''' </summary>
    Private Function BeginSetCaption(ByVal invokeid As String, ByVal caption As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginSetCaption
        Return AsyncResultFactory.StartAction(New ActionParameterResult1(Of String)(New AsyncResult(Of Boolean)(callback, state), invokeid, caption), New Threading.WaitCallback(AddressOf Me.ActionSetCaption))
    End Function
    Private Function EndSetCaption(ByVal asyncresult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndSetCaption
        Return AsyncResultFactory.EndActionBool(asyncresult)
    End Function
#End Region

#Region "Show"
    Private Sub ActionShow(ByVal state As Object)
        Try
            PWDebug.TraceIn()
            Dim success As Boolean = False
            Dim input As ActionParameter = TryCast(state, ActionParameter)
            Dim asyncresult As AsyncResult(Of Boolean) = TryCast(input.AsyncResult, AsyncResult(Of Boolean))
            Dim failure As Exception = Nothing
            Try
                ' Only an existing control is refreshed; success is reported even when it is not
                ' ready yet.
                If Not Me.GetProgressCtrl Is Nothing Then
                    m_ProgressCtrl.Refresh()
                End If
                success = True
            Catch ex As Exception
                failure = ex
            End Try
            Try
                RaiseEvent Show(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(input.InvokeId, success, failure))
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
            If failure Is Nothing Then
                asyncresult.SetAsCompleted(success, False)
            Else
                CType(asyncresult, AsyncResultNoResult).SetAsCompleted(failure, False)
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub
    Private Function BeginShow(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginShow
        Return AsyncResultFactory.StartAction(New ActionParameter(New AsyncResult(Of Boolean)(callback, state), invokeid), New Threading.WaitCallback(AddressOf Me.ActionShow))
    End Function
    Private Function EndShow(ByVal asyncresult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndShow
        Return AsyncResultFactory.EndActionBool(asyncresult)
    End Function
#End Region

#Region "Unload"
    ''' <summary>
    ''' Queued onto the GUI thread by ActionUnload.
    ''' </summary>
    Private Sub DoUnload()
        Try
            PWDebug.TraceIn()
            ' A queued unload that finds the window already disposed does nothing.
            If Me.IsDisposed = False Then
                PWPO.RemoveWindow(Me)
                SyncLock Me
                    ' GetProgressCtrl fetches only while ShowProgressWindow is on, so this direct
                    ' call also collects the control when that parameter is off.
                    If Me.GetProgressCtrl Is Nothing AndAlso Not m_CreateProcessAysncResult Is Nothing Then
                        m_ProgressCtrl = MainForm.GetProgress(m_CreateProcessAysncResult)
                    End If
                    If m_ProgressCtrl Is Nothing AndAlso Not m_Timer Is Nothing Then
                        ' The control is not created yet; UpdateProgress removes it once it arrives.
                        m_DestroyProgress = True
                        ' Example: an unload arrives before creation finishes, so the flag is set
                        ' and UpdateProgress runs after 100 ms, retries every 1000 ms while the
                        ' control is missing, then removes it and disposes the window.
                        m_Timer.Change(100, -1)
                    Else
                        ' With no timer there is no deferred path, so removal and Dispose happen
                        ' at once, even when the control reference is Nothing.
                        MainForm.RemoveProgress(CType(Me, IQuaneVelDescriptor).Id, m_ProgressCtrl)
                        m_ProgressCtrl = Nothing
                        Me.Dispose()
                    End If
                End SyncLock
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Consults UnloadValid handlers first; success here means only that DoUnload was queued, not
    ''' that the window is already gone.
    ''' </summary>
    Private Sub ActionUnload(ByVal state As Object)
        Try
            PWDebug.TraceIn()
            Dim success As Boolean = False
            Dim input As ActionParameter = TryCast(state, ActionParameter)
            Dim asyncresult As AsyncResult(Of Boolean) = TryCast(input.AsyncResult, AsyncResult(Of Boolean))
            Dim failure As Exception = Nothing

            Dim args As New JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs(input.InvokeId)

            RaiseEvent UnloadValid(Me, args)
            Dim cancel As Boolean
            If args.Cancel Then
                cancel = True
                ' A veto completes the call as a failure with QuaneVelExceptionValidCancel, and no
                ' unload is queued.
                failure = New JALREFEN.Exceptions.QuaneVelExceptionValidCancel
            End If
            If Not cancel Then
                Try
                    CType(PWPO, IQuaneVelGUIThreadInvoker).BeginInvoke(New InvokeDelegate(AddressOf Me.DoUnload))
                    success = True
                Catch ex As Exception
                    failure = ex
                End Try
            End If
            Try
                RaiseEvent Unload(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(input.InvokeId, success, failure))
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
            If failure Is Nothing Then
                asyncresult.SetAsCompleted(success, False)
            Else
                CType(asyncresult, AsyncResultNoResult).SetAsCompleted(failure, False)
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Function BeginUnload(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginUnload
        Return AsyncResultFactory.StartAction(New ActionParameter(New AsyncResult(Of Boolean)(callback, state), invokeid), New Threading.WaitCallback(AddressOf Me.ActionUnload))
    End Function
    Private Function EndUnload(ByVal asyncresult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndUnload
        Return AsyncResultFactory.EndActionBool(asyncresult)
    End Function
#End Region

    Private ReadOnly Property WindowTyp() As JALREFEN.Enumerations.QuaneVelEnumWindowTyp Implements JALREFEN.Interfaces.IQuaneVelWindow.WindowTyp
        Get
            Return JALREFEN.Enumerations.QuaneVelEnumWindowTyp.ID_WINDOW_PROGRESS
        End Get
    End Property

    ''' <summary>
    ''' Returns "" until the control is ready.
    ''' </summary>
    Private ReadOnly Property Caption As String Implements JALREFEN.Interfaces.IQuaneVelWindow.Caption
        Get
            If Not Me.GetProgressCtrl Is Nothing Then
                Return m_ProgressCtrl.Caption
            Else
                Return ""
            End If
        End Get
    End Property

    Private ReadOnly Property Source() As JALREFEN.Interfaces.IQuaneVelDescriptor Implements JALREFEN.Interfaces.IQuaneVelWindow.Source
        Get
            Return m_Source
        End Get
    End Property

    Private ReadOnly Property uiTyp() As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTyp
        Get
            Return JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED
        End Get
    End Property

    Private ReadOnly Property uiTypInfo() As String Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTypInfo
        Get
            Return ""
        End Get
    End Property

#Region "Progress"
    ''' <summary>
    ''' Stores the values under the lock, then pushes them straight to a ready control and cancels
    ''' any pending timer run; if the control is not ready, it arms the timer for 100 ms so
    ''' UpdateProgress delivers the latest values. MainForm.SetProgress gets every value, and no
    ''' event is raised.
    ''' </summary>
    Private Sub ActionProgress(ByVal state As Object)
        Try
            PWDebug.TraceIn()

            Dim input As ActionParameterResult2(Of Single, String) = state
            Dim asyncresult As AsyncResult(Of Boolean) = TryCast(CType(input, ActionParameter).AsyncResult, AsyncResult(Of Boolean))
            Dim failure As Exception = Nothing
            Dim success As Boolean = False
            Try
                SyncLock Me
                m_Progress = input.Result1
                m_State = input.Result2
                ' Example: BeginProgress(0.25, "a") and then (0.5, "b") before the control exists:
                ' the second call overwrites the first and re-arms the timer, so UpdateProgress
                ' shows only 0.5 with "b". After an unload sets the flag, values are stored but no
                ' longer scheduled.
                If Not m_Timer Is Nothing AndAlso Not m_DestroyProgress Then
                    If Not Me.GetProgressCtrl Is Nothing Then
                        m_ProgressCtrl.SetProgress(m_Progress, m_State)
                        m_Timer.Change(-1, -1)
                    Else
                        m_Timer.Change(100, -1)
                    End If
                End If
                MainForm.SetProgress(CType(Me, IQuaneVelDescriptor).Id, m_Progress)
                End SyncLock
                success = True
            Catch ex As Exception
                failure = ex
            End Try

            If failure Is Nothing Then
                asyncresult.SetAsCompleted(success, False)
            Else
                CType(asyncresult, AsyncResultNoResult).SetAsCompleted(failure, False)
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Passes an empty invoke id because ActionProgress reports through no event.
    ''' </summary>
    Private Function BeginProgress(ByVal progress As Single, ByVal statetext As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginProgress
        Return AsyncResultFactory.StartAction( _
            New ActionParameterResult2(Of Single, String)( _
                New AsyncResult(Of Boolean)(callback, state), "", progress, statetext), New Threading.WaitCallback(AddressOf Me.ActionProgress))
    End Function
    Private Sub EndProgress(ByVal asyncresult As System.IAsyncResult) Implements JALREFEN.Interfaces.IQuaneVelWindow.EndProgress
        AsyncResultFactory.EndActionBool(asyncresult)
    End Sub
#End Region


    ''' <summary>
    ''' The timer is disposed only when disposing is True, but all references are cleared in both
    ''' cases, so later calls find Nothing.
    ''' </summary>
    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        If disposing Then
            If Not m_Timer Is Nothing Then
                m_Timer.Dispose()
            End If
        End If
        m_Timer = Nothing
        m_Source = Nothing
        m_CreateProcessAysncResult = Nothing
        m_ProgressCtrl = Nothing
        Return MyBase.Dispose(disposing)
    End Function
End Class
End Namespace
