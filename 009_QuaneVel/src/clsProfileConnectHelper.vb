' Connects and disconnects project nodes so that their connection states match the current
' profile. It runs as an asynchronous action, and it is added to SOLRIREL.LoadAction while the
' autoconnect program parameter is on. BeginStartAction queues ActionStart, which resets the run
' state, loads the profile's connection elements and calls ProcessAction once. ProcessAction walks
' the elements, issues one connect or disconnect request and returns; ConnectDisconnectCallback
' re-enters it with the finished node id, so the walk resumes at m_CurStep. When the walk ends or
' is cancelled, EndAction completes m_Result, which is False if any request failed.
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports System.Windows.Forms
Imports JALREFEN.EventArgs
Imports PWUtil5

Namespace QuaneVel
Public Class clsProfileConnectHelper
    Inherits clsPWBase
    Implements IQuaneVelAsyncActionProvider

    Public Event MessageEvent(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventMessageArgs) Implements IQuaneVelAsyncActionProvider.MessageEvent
    ''' <summary>
    ''' Set only by the constructor; it decides whether the helper follows the autoconnect parameter
    ''' and must unhook from it in Dispose.
    ''' </summary>
    Private m_QuaneVelProjectLoadFlag As Boolean = False
    ''' <summary>
    ''' Tracks whether Me is currently added as a load action provider, so adds and removes stay
    ''' paired and Dispose removes only a registration that exists.
    ''' </summary>
    Private m_bRegisteredQuaneVelLoadAction As Boolean = False
    ''' <summary>
    ''' Checked by the element loop in ProcessAction before each step; set by CancelAction and reset
    ''' by ActionStart.
    ''' </summary>
    Private m_Cancel As Boolean
    ''' <summary>
    ''' Connection elements of the current profile, 1-based and indexed by m_CurStep.
    ''' </summary>
    Private m_collConnectElems As Collection
    ''' <summary>
    ''' Number of elements already handled; with 3 of 12 done, the next request uses element 4 and
    ''' progress shows 25%.
    ''' </summary>
    Private m_CurStep As Integer
    ''' <summary>
    ''' Ids of nodes with a request outstanding, keyed by id; a callback whose id is not here is
    ''' ignored by ProcessAction.
    ''' </summary>
    Private m_Ids As Collection
    ''' <summary>
    ''' Tells LogOutput whether a failed response belonged to a connect (True) or a disconnect
    ''' request.
    ''' </summary>
    Private m_bConnecting As Boolean
    ''' <summary>
    ''' True only while a BeginConnectNode or BeginDisconnectNode call has not yet returned; a
    ''' callback arriving in that window records its result and leaves the loop to the outer call
    ''' that is still running.
    ''' </summary>
    Private m_bRequestInProc As Boolean
    ''' <summary>
    ''' True from issuing a request until its callback has been processed; if it is already False
    ''' when the Begin call returns, the request completed synchronously and the loop goes on.
    ''' </summary>
    Private m_bResponseInProc As Boolean
    Private m_IntProcessActionResult As Boolean
    ''' <summary>
    ''' Set by any failed request; decides the final result and whether the failure message is
    ''' shown.
    ''' </summary>
    Private m_bFailed As Boolean
    ''' <summary>
    ''' Result of the run in progress; ActionStart takes it from the action parameter, and either
    ''' EndAction or the early-failure path completes it.
    ''' </summary>
    Private m_Result As AsyncResult(Of Boolean) = Nothing

    Public Sub New(ByVal quanevelprojectloadflag As Boolean)
        MyBase.New()

        m_QuaneVelProjectLoadFlag = quanevelprojectloadflag

        If m_QuaneVelProjectLoadFlag Then
            AddHandler PWPO.ProgramParameter.SetParameterEvent, AddressOf ProgramParameter_SetParameterEvent
            ' Calling the handler right after subscribing applies the current parameter value at
            ' once instead of waiting for the next change.
            Call ProgramParameter_SetParameterEvent(Nothing, Nothing)
        End If
    End Sub
#Region "Dispose"
    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        If disposing Then
            Try
                If m_QuaneVelProjectLoadFlag Then
                    RemoveHandler PWPO.ProgramParameter.SetParameterEvent, AddressOf ProgramParameter_SetParameterEvent
                End If

                If m_bRegisteredQuaneVelLoadAction Then
                    SOLRIREL.LoadAction.BeginRemoveActionProvider(clsGuid.GetGuid, Me, Nothing, Nothing)
                End If
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End If

        Return MyBase.Dispose(disposing)
    End Function

#End Region
#Region "Projektverbindungen herstellen"
    Public Function BeginStartAction(ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements IQuaneVelAsyncActionProvider.BeginStartAction
        ' The AsyncResult built here carries the caller's callback and state and becomes m_Result
        ' inside ActionStart.
        Return AsyncResultFactory.StartAction(New ActionParameter(New AsyncResult(Of Boolean)(callback, state), ""), AddressOf ActionStart)
    End Function

    Public Function EndStartAction(ByVal asyncResult As System.IAsyncResult) As Boolean Implements IQuaneVelAsyncActionProvider.EndStartAction
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    Public Sub CancelAction(ByVal result As System.IAsyncResult) Implements IQuaneVelAsyncActionProvider.CancelAction
        ' Only the run held in m_Result can be cancelled; the flag takes effect at the next step
        ' of the element loop, so a request already issued still finishes.
        If result Is m_Result Then
            m_Cancel = True
        End If
    End Sub

    Public ReadOnly Property Caption() As String Implements IQuaneVelAsyncActionProvider.Caption
        Get
            Return MainLanguage.GetString("Profiles", "ConnectDTMs", "DTMs verbinden")
        End Get
    End Property

    Private Sub ActionStart(ByVal state As Object)
        Try
            PWDebug.TraceIn()

            Dim bSuccess As Boolean = False
            Dim param As ActionParameter = TryCast(state, ActionParameter)

            ' Clears state left by an earlier run so the walk starts at the first element with no
            ' outstanding ids.
            m_Cancel = False
            m_bFailed = False
            m_CurStep = 0
            m_Ids = New Collection
            m_bConnecting = False
            m_bRequestInProc = False
            m_bResponseInProc = False

            m_Result = TryCast(param.AsyncResult, AsyncResult(Of Boolean))

            ' A message is shown for invalid project data or an invalid profile; with no current
            ' profile nothing is shown, but the run still completes as False below.
            If Not ProfileCol.IsInvalidProjectData Then
                If ProfileCol.CurrentProfile IsNot Nothing Then
                    If ProfileCol.CurrentProfile.IsValidProfile Then
                        m_collConnectElems = ProfileCol.CurrentProfile.GetProfileConnectionData()
                        If m_collConnectElems IsNot Nothing Then
                            ' The empty lastid matches the empty id in ProcessAction, so this
                            ' first call skips the callback bookkeeping and starts the loop; from
                            ' here completion is left to EndAction.
                            ProcessAction("", True)
                            bSuccess = True
                        End If
                    Else
                        ShowMessage(MSG_CANNOT_START_CONNECT_DTMS)
                    End If
                End If
            Else
                ShowMessage(MSG_CANNOT_START_CONNECT_DTMS)
            End If

            ' Only runs that never reached ProcessAction complete here, with False.
            If Not bSuccess Then
                m_Result.SetAsCompleted(bSuccess, False)
                m_Result = Nothing
            End If

            param.Dispose()

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub ProgramParameter_SetParameterEvent(sender As Object, e As QuaneVelEventActionProgramParameterArgs)
        ' Adds Me as a load action provider when autoconnect turns on and removes it when it turns
        ' off; the flag keeps repeated events from adding or removing twice.
        If ProgramParameterProjectAutoconnect.Value Then
            If m_bRegisteredQuaneVelLoadAction = False Then
                m_bRegisteredQuaneVelLoadAction = True

                SOLRIREL.LoadAction.BeginAddActionProvider(clsGuid.GetGuid, Me, Nothing, Nothing)
            End If
        Else
            If m_bRegisteredQuaneVelLoadAction Then
                m_bRegisteredQuaneVelLoadAction = False

                SOLRIREL.LoadAction.BeginRemoveActionProvider(clsGuid.GetGuid, Me, Nothing, Nothing)
            End If
        End If
    End Sub

    Public Delegate Sub ProcessActionDelegate(ByVal id As String, ByVal success As Boolean)

    ''' <summary>
    ''' Serves both the first call from ActionStart and each completion from
    ''' ConnectDisconnectCallback. It removes the finished id, logs a failure, then advances until a
    ''' request is pending, the elements run out or the run is cancelled.
    ''' </summary>
    Private Function ProcessAction(ByVal lastid As String, ByVal success As Boolean) As Boolean
        Try
            PWDebug.TraceIn()

            Dim QuaneVelProjectNode As IQuaneVelProjectNode
            Dim element As clsProfileElement
            Dim id As String = ""
            Dim IdsToSend As New Collection

            If m_Ids Is Nothing Then Exit Function

            'lastid löschen
            For i As Integer = 1 To m_Ids.Count
                ' Collection indexes start at 1; removing inside the loop is harmless because the
                ' loop exits right after.
                If m_Ids(i) = lastid Then
                    m_Ids.Remove(i)
                    id = lastid
                    Exit For
                End If
            Next

            ' id stays empty when lastid is not outstanding, so unknown callbacks end here; the
            ' initial empty lastid passes because both values are empty.
            If id <> lastid Then Exit Function

            m_bResponseInProc = False

            If Not success Then
                LogOutput(id, m_bConnecting)
            End If

            ' This is a callback fired synchronously inside a Begin call; the outer ProcessAction
            ' is still in its loop and continues once Begin returns, so this call must not advance
            ' m_CurStep.
            If m_bRequestInProc Then Exit Function

            m_bConnecting = False
            m_IntProcessActionResult = False

            If m_collConnectElems Is Nothing Then Exit Function

            If m_collConnectElems.Count > 0 Then
                ' Progress is rounded to a whole percent; for example, step 1 of 3 gives
                ' CInt(33.33) = 33.
                OnProgress(CInt(m_CurStep / m_collConnectElems.Count * 100))

                While m_CurStep < m_collConnectElems.Count And Not m_Cancel
                    If Not m_bRequestInProc And Not m_bResponseInProc Then
                        m_CurStep += 1

                        ' m_CurStep is incremented first because Collection items start at 1.
                        element = m_collConnectElems.Item(m_CurStep)

                        QuaneVelProjectNode = SOLRIREL.Project.GetProjectNode(element.SourceId)

                        If QuaneVelProjectNode IsNot Nothing Then
                            id = QuaneVelProjectNode.Id

                            ' Connects only nodes that are neither connected online nor connected
                            ' offline, support frame communication and are marked Connected in the
                            ' profile.
                            If QuaneVelProjectNode.OnlineState <> QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE And
                               QuaneVelProjectNode.OnlineState <> QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE And
                               QuaneVelProjectNode.CatalogueObject.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_FRAMECOMMUNICTION) And
                               element.Connected Then
                                m_Ids.Add(id, id)

                                m_bConnecting = True
                                ' Both flags are set before the request so a synchronous callback
                                ' sees it still in progress.
                                m_bRequestInProc = True
                                m_bResponseInProc = True

                                ' The id is passed as the async state so the callback can tell
                                ' which node finished.
                                If SOLRIREL.Project.BeginConnectNode(clsGuid.GetGuid, id, False, False, AddressOf ConnectDisconnectCallback, id) Is Nothing Then
                                    ' A Nothing result means the request was not started; it
                                    ' counts as a failed connect and the loop moves on.
                                    LogOutput(id, True)

                                    m_Ids.Remove(id)

                                    m_bRequestInProc = False
                                    m_bResponseInProc = False

                                    GoTo LoopEnd
                                Else
                                    m_bRequestInProc = False

                                    ' If the response already arrived during the call, the loop
                                    ' goes on to the next element; otherwise it returns and the
                                    ' callback resumes it.
                                    If Not m_bResponseInProc Then
                                        GoTo LoopEnd
                                    Else
                                        m_IntProcessActionResult = True
                                        Exit Function
                                    End If
                                End If
                            ElseIf (QuaneVelProjectNode.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE Or
                                    QuaneVelProjectNode.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE) And
                                    QuaneVelProjectNode.CatalogueObject.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_FRAMECOMMUNICTION) And
                                    Not element.Connected Then

                                ' Disconnects nodes that are connected but not marked Connected in
                                ' the profile; the flow mirrors the connect branch.
                                m_bRequestInProc = True
                                m_bResponseInProc = True

                                m_Ids.Add(id, id)

                                ' Set before the request so a failure reported by the callback is
                                ' logged as a disconnect.
                                m_bConnecting = False

                                If SOLRIREL.Project.BeginDisconnectNode(clsGuid.GetGuid, id, False, AddressOf ConnectDisconnectCallback, id) Is Nothing Then
                                    LogOutput(id, False)

                                    m_Ids.Remove(id)

                                    m_bRequestInProc = False
                                    m_bResponseInProc = False
                                Else
                                    m_bRequestInProc = False

                                    If m_bResponseInProc Then
                                        m_IntProcessActionResult = True
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
LoopEnd:
                        ' Nodes missing from the project or already in the wanted state only
                        ' advance the progress.
                        OnProgress(CInt(m_CurStep / m_collConnectElems.Count * 100))
                    End If
                End While
            End If

            ' Reached when every element is handled or the run was cancelled; in both cases the
            ' result is completed with Not m_bFailed.
            EndAction()
            m_IntProcessActionResult = True

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)

            m_IntProcessActionResult = False
        End Try
    End Function

    Private Sub OnProgress(ByVal percent As Integer)
        Try
            PWDebug.TraceIn()

            ' Listeners receive progress as text such as "25%".
            RaiseEvent MessageEvent(Me, New QuaneVelEventMessageArgs(percent.ToString & "%"))

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub LogOutput(ByVal id As String, ByVal IsConnectRequest As Boolean)
        Dim strText As String
        Dim QuaneVelProjectNode As IQuaneVelProjectNode

        ' The failure is recorded even when the node can no longer be found and so is not
        ' reported.
        m_bFailed = True

        QuaneVelProjectNode = SOLRIREL.Project.GetProjectNode(id)

        If QuaneVelProjectNode IsNot Nothing Then
            If IsConnectRequest Then
                strText = MainLanguage.GetString("Profiles", "ConnectDTMFailed", "Verbindungsaufbau zum DTM fehlgeschlagen")
            Else
                strText = MainLanguage.GetString("Profiles", "DisconnectDTMFailed", "Verbindungsabbau vom DTM fehlgeschlagen")
            End If

            PWDebug.ShowData(PWPO, 1, strText & ": " & QuaneVelProjectNode.Caption)
        End If
    End Sub

    Private Sub EndAction()
        Try
            PWDebug.TraceIn()

            If m_bFailed Then
                Call ShowMessage(MSG_CONNECT_DTMS_FAILED)
            End If

            ' m_Result is Nothing if ActionStart could not cast the action parameter's result.
            If m_Result IsNot Nothing Then m_Result.SetAsCompleted(Not m_bFailed, False)

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub ConnectDisconnectCallback(ByVal result As IAsyncResult)
        Try
            PWDebug.TraceIn()

            Dim res As AsyncResult(Of Boolean) = DirectCast(result, AsyncResult(Of Boolean))

            ' AsyncState holds the node id given to BeginConnectNode or BeginDisconnectNode;
            ' EndInvoke yields whether that request succeeded.
            ProcessAction(DirectCast(result.AsyncState, String), res.EndInvoke)

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)

            ' An error while reading the result counts as a failure for that id, so the remaining
            ' elements are still processed.
            ProcessAction(TryCast(result.AsyncState, String), False)
        End Try
    End Sub
#End Region
End Class
End Namespace
