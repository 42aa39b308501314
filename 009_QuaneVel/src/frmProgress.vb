' Shows a progress window that callers feed through an asynchronous BeginProgress/EndProgress
' pair. ActionProgress stores the percentage and status text, checks the shared cancellation
' source under a lock, and then queues GUIThreadProgress on the GUI thread to repaint the labels.
' The cancel button and the Escape key cancel that same source and close the window, and callers
' read the result through ProgressCancellationToken. On load, an optional callback is started
' asynchronously with the invoke id, while a timer blinks the LED on its own.
Imports System.Threading
Imports QuaneVel
Imports JALREFEN.EventArgs
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports PWUtil5.ButtonLibrary

#Region " FirmenNamespace "

Namespace QuaneVel

#End Region

    ''' <summary>
    ''' Klasse zur Realisierung Fortschrittsanzeige
    ''' </summary>
    ''' <remarks></remarks>
    Public Class frmProgress
        Inherits frmPWStdForm

#Region " Member-Variablen "

        'Member zur Realisierung Fortschrittsanzeige
        Private m_CancelTokenSource As CancellationTokenSource = Nothing
        ''' <summary>
        ''' Passed back in the window-loaded event arguments so the caller can tell which request
        ''' opened this window.
        ''' </summary>
        Private m_InvokeId As String = ""
        Private m_Language As clsControlLanguageHelper
        ''' <summary>
        ''' Guards every read and write of m_CancelTokenSource, from the worker action, the token
        ''' getter, the cancel button and the Escape key.
        ''' </summary>
        Private m_LockObject As New Object
        ''' <summary>
        ''' ActionProgress writes this value and the status text without a lock, and
        ''' GUIThreadProgress reads them later, so a repaint shows whichever values were written
        ''' last.
        ''' </summary>
        Private m_Progress As Single = 0
        Private m_StateText As String = ""
        Private m_WindowloadedCallback As EventHandler(Of QuaneVelEventWindowArgs) = Nothing

        Private Sub DoProgress(progress As Single, state As String)


        End Sub
#End Region

        Friend Overrides ReadOnly Property ControlId As String
            Get
                Return Me.Id
            End Get
        End Property

#Region " Konstruktoren "

        Public Sub New(id As String, invokeid As String, windowloadedcallback As EventHandler(Of QuaneVelEventWindowArgs), title As String, src As IQuaneVelDescriptor)

            MyBase.New(id, True, False, src, QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, "")


            m_WindowloadedCallback = windowloadedcallback
            m_InvokeId = invokeid

            'Aufruf für den Designer
            InitializeComponent()

            ' A Nothing title keeps the caption set by the designer.
            If title IsNot Nothing Then
                Me.Text = title
            End If

            Font = New Font(SystemInformation.MenuFont, FontStyle.Regular)

            ' One source is created for the form's lifetime and never replaced, so once it is
            ' cancelled it stays cancelled.
            m_CancelTokenSource = New CancellationTokenSource()

            ' Runs after InitializeComponent, so the controls passed in with Me already exist when
            ' Update is called.
            m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)
            m_Language.Update()

        End Sub

#End Region

#Region " Eigenschaften "

        Public Overrides ReadOnly Property WindowTyp() As QuaneVelEnumWindowTyp
            Get
                Return QuaneVelEnumWindowTyp.ID_WINDOW_PROGRESS
            End Get
        End Property

#End Region

#Region " Events "

#Region " Fortschrittsanzeige "

        Private Sub GUIThreadProgress()
            Try
                ' Works on a clamped copy for display only, so 130 shows as "100%" and -5 leaves
                ' the percent label blank.
                Dim currentProgress As Single = m_Progress

                If currentProgress < 0 Then
                    currentProgress = 0
                ElseIf currentProgress > 100 Then
                    currentProgress = 100
                End If

                With lblState
                    .Text = m_StateText
                    ' Refresh repaints at once, because queued updates can arrive faster than
                    ' normal paint messages.
                    .Refresh()
                End With
                ' Zero shows nothing instead of "0%". With the "0" format, 42.6 is displayed as
                ' "43%".
                If currentProgress > 0 Then
                    lblPercent.Text = Format(currentProgress, "0") & "%"
                Else
                    lblPercent.Text = ""
                End If
                lblPercent.Refresh()
                ctrlLedIndicator.Toggle()
                MainModule.DoEvents()
            Catch ex As Exception

            End Try
        End Sub

        Private Sub ActionProgress(ByVal state As Object)
            Try
                PWDebug.TraceIn()
                Dim hasstarted As Boolean = False
                ' The state object is the ActionParameterResult2 built in BeginProgress. Result1
                ' holds the percentage and Result2 holds the status text.
                Dim pararesult As ActionParameterResult2(Of Single, String) = TryCast(state, ActionParameterResult2(Of Single, String))
                Dim result As AsyncResult(Of Boolean) = TryCast(pararesult.AsyncResult, AsyncResult(Of Boolean))

                Dim avException As Exception = Nothing
                Try

                    m_Progress = pararesult.Result1
                    m_StateText = pararesult.Result2


                    ' Defaults to cancelled, so no repaint is queued when the source is Nothing.
                    Dim iscanceled As Boolean = True
                    SyncLock (m_LockObject)
                        If m_CancelTokenSource IsNot Nothing Then
                            iscanceled = m_CancelTokenSource.IsCancellationRequested
                        End If
                    End SyncLock
                    If Not iscanceled Then
                        ' BeginInvoke only queues the repaint and does not wait for it, so
                        ' hasstarted means "queued", not "shown".
                        PWPOUiKernel.GUIThreadInvoker.BeginInvoke(New Action(AddressOf GUIThreadProgress))
                        hasstarted = True
                    End If
                Catch ex As Exception
                    avException = ex

                End Try

                'Bei normaler Ausführung und Fehlern muss EndInvoke des AsyncResult aufgerufen werden
                If avException Is Nothing Then
                    ' The Boolean result is True when a repaint was queued and False when
                    ' cancellation had already been requested.
                    result.SetAsCompleted(hasstarted, False)
                Else
                    'Als Fehler beenden
                    result.SetAsCompleted(avException, False)
                End If
                PWDebug.TraceOut(Nothing)
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try

        End Sub

        Public Overrides Function BeginProgress(ByVal progress As Single, ByVal statetext As String, ByVal callback As AsyncCallback, ByVal state As Object) As System.IAsyncResult
            ' The empty string is passed as the second constructor argument. The new AsyncResult
            ' carries the caller's callback and state, and ActionProgress completes it.
            Return AsyncResultFactory.StartAction(New ActionParameterResult2(Of Single, String)(New AsyncResult(Of Boolean)(callback, state), "", progress, statetext), AddressOf ActionProgress)
        End Function

        Public Overrides Sub EndProgress(ByVal asyncResult As System.IAsyncResult)
            ' Finishes the operation started by BeginProgress for the given IAsyncResult.
            AsyncResultFactory.EndActionBool(asyncResult)
        End Sub

        ''' <summary>
        ''' Gibt das Cancel-Flag zurück
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides ReadOnly Property ProgressCancellationToken As System.Threading.CancellationToken
            Get
                ' When there is no source, CancellationToken.None is returned, a token that can
                ' never be cancelled.
                Dim tokenresult As CancellationToken = CancellationToken.None
                SyncLock m_LockObject
                    If m_CancelTokenSource IsNot Nothing Then
                        tokenresult = m_CancelTokenSource.Token
                    End If
                End SyncLock
                Return tokenresult
            End Get
        End Property

#End Region

        Private Sub btCancel_Click(sender As Object, e As System.EventArgs) Handles btCancel.Click
            SyncLock m_LockObject
                If Me.m_CancelTokenSource IsNot Nothing Then
                    ' Cancel(False) runs all registered callbacks even if one throws. This happens
                    ' while the lock is held.
                    m_CancelTokenSource.Cancel(False)
                End If
            End SyncLock
            ' The window closes only after the token has been signalled, so callers polling the
            ' token see the cancellation.
            Close()
        End Sub

#End Region

        Private Sub timIndicator_Tick(sender As System.Object, e As System.EventArgs) Handles timIndicator.Tick
            ' Keeps the LED blinking between progress updates, alongside the toggle done in
            ' GUIThreadProgress.
            ctrlLedIndicator.Toggle()

        End Sub

        Protected Overrides Sub OnLoad(e As System.EventArgs)
            MyBase.OnLoad(e)
            If m_WindowloadedCallback IsNot Nothing Then
                ' The delegate's BeginInvoke starts the callback without waiting for it, so OnLoad
                ' returns before the callback finishes.
                m_WindowloadedCallback.BeginInvoke(Me, New JALREFEN.EventArgs.QuaneVelEventWindowArgs(m_InvokeId, Me), Nothing, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Verarbeitung der speziellen KeyDowns
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            'esc-Taste  schließt das Fenster vor allem bei kleinen Fenstern
            'und somit einen Zugriff auf den Schließen-Knopf moeglicherweise verhindern 

            If e.KeyCode = Keys.Escape Then

                ' Escape follows the same cancel-then-close path as the cancel button.
                SyncLock m_LockObject
                    If m_CancelTokenSource IsNot Nothing Then
                        m_CancelTokenSource.Cancel(False)
                    End If
                End SyncLock
                Close()
                e.Handled = True
            End If

            ' The base handler still runs after Escape, with Handled already set to True.
            MyBase.OnKeyDown(e)
        End Sub

    End Class

#Region " FirmenNamespace "
End Namespace
#End Region
