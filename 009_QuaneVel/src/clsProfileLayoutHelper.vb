Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports System.Windows.Forms
Imports JALREFEN.EventArgs
Imports PWUtil5

Namespace QuaneVel
Partial Public Class clsProfileLayoutHelper
    Inherits clsPWBase
    Implements IQuaneVelAsyncActionProvider

    Public Event MessageEvent(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventMessageArgs) Implements IQuaneVelAsyncActionProvider.MessageEvent
    Private m_QuaneVelProjectLoadFlag As Boolean = False
    Private m_bRegisteredQuaneVelLoadAction As Boolean = False
    Private m_Cancel As Boolean
    Private m_bFailed As Boolean
    ''' <summary>
    ''' Holds the result of the run in progress so CancelAction reacts only to that run; cleared
    ''' when ActionStart finishes.
    ''' </summary>
    Private m_Result As System.IAsyncResult = Nothing
    Public Sub New(ByVal quanevelprojectloadflag As Boolean)
        MyBase.New()

        m_QuaneVelProjectLoadFlag = quanevelprojectloadflag

        If m_QuaneVelProjectLoadFlag Then
            AddHandler PWPO.ProgramParameter.SetParameterEvent, AddressOf ProgramParameter_SetParameterEvent
            ' Applies the current parameter value at once, so the registration matches it before
            ' any change event arrives.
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
                ' Removes the load action registration only when this instance made it.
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
#Region "Letztes Projektlayout wieder herstellen"
    Public Function BeginStartAction(ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements IQuaneVelAsyncActionProvider.BeginStartAction
        ' Unlike clsProfileConnectHelper, this passes PWPO.GUIThreadInvoker to the factory, so
        ' ActionStart is dispatched through it.
        m_Result = AsyncResultFactory.StartAction(New ActionParameter(New AsyncResult(Of Boolean)(callback, state)), AddressOf ActionStart, PWPO.GUIThreadInvoker)
        Return m_Result
    End Function

    Public Function EndStartAction(ByVal asyncResult As System.IAsyncResult) As Boolean Implements IQuaneVelAsyncActionProvider.EndStartAction
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    Public Sub CancelAction(ByVal result As System.IAsyncResult) Implements IQuaneVelAsyncActionProvider.CancelAction
        If result Is m_Result Then
            m_Cancel = True
        End If
    End Sub

    Public ReadOnly Property Caption() As String Implements IQuaneVelAsyncActionProvider.Caption
        Get
            Return MainLanguage.GetString("Profiles", "ReloadProjectLayout", "Projektzustand wieder herstellen")
        End Get
    End Property

    Private Sub ActionStart(ByVal state As Object)
        Try
            PWDebug.TraceIn()

            Dim bSuccess As Boolean = False
            Dim param As ActionParameter = TryCast(state, ActionParameter)
            ' Both casts use the same state object, so param and result come from one
            ' ActionParameter.
            Dim result As AsyncResult(Of Boolean) = TryCast(TryCast(state, ActionParameter).AsyncResult, AsyncResult(Of Boolean))

            m_Cancel = False
            m_bFailed = False

            ' A message is shown for invalid project data or an invalid profile; with no current
            ' profile the run just completes as False.
            If Not ProfileCol.IsInvalidProjectData Then
                If ProfileCol.CurrentProfile IsNot Nothing Then
                    If ProfileCol.CurrentProfile.IsValidProfile Then
                        ' The inner handler makes an exception from ProcessAction end the run as
                        ' False instead of skipping completion.
                        Try
                            ProcessAction()
                            bSuccess = True
                        Catch ex As Exception
                            PWDebug.ShowException(ex)
                        End Try
                    Else
                        ShowMessage(MSG_CANNOT_START_LAYOUT_LOAD)
                    End If
                End If
            Else
                ShowMessage(MSG_CANNOT_START_LAYOUT_LOAD)
            End If

            ' bSuccess reflects only whether ProcessAction ran without throwing; failures recorded
            ' in m_bFailed do not change it here.
            result.SetAsCompleted(bSuccess, False)

            m_Result = Nothing

            param.Dispose()

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

    Private Sub OnProgress(ByVal msg As String)
        Try
            PWDebug.TraceIn()

            RaiseEvent MessageEvent(Me, New QuaneVelEventMessageArgs(msg))

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub LogOutput(ByVal caption As String, ByVal IsOpenRequest As Boolean)
        Dim strText As String

        ' Records the failure for the run before the window caption is reported.
        m_bFailed = True

        If IsOpenRequest Then
            strText = MainLanguage.GetString("Profiles", "OpenWindowFailed", "Öffnen des Fensters fehlgeschlagen")
        Else
            strText = MainLanguage.GetString("Profiles", "CloseWindowFailed", "Schließen des Fensters fehlgeschlagen")
        End If

        PWDebug.ShowData(PWPO, 1, strText & ": " & caption)
    End Sub

    Private Sub ProgramParameter_SetParameterEvent(sender As Object, e As QuaneVelEventActionProgramParameterArgs)
        ' Adds or removes Me as a load action provider when the reload-layout parameter changes;
        ' the flag prevents adding or removing it twice.
        If ProgramParameterReloadProjectLayout.Value Then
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

    Public Delegate Sub ProcessActionDelegate()
End Class
End Namespace
