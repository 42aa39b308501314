Imports System
Imports System.Threading
Imports System.ComponentModel
Imports JALREFEN.Interfaces


''' <summary>
'''  Primary implementation of the IAsyncResult, this provides the warranties of synchronization, signalling and so forth.
''' </summary>
Public Class AsyncResultNoResult
    Inherits clsBase
    Implements IQuaneVelAsyncResult

    Private m_AsyncCallback As AsyncCallback = Nothing
    Private m_AsyncState As Object = Nothing
    ''' <summary>
    ''' Must hold the UI thread for EndInvoke to pump messages while it waits. If it stays Nothing,
    ''' a wait on the UI thread blocks outright.
    ''' </summary>
    Public Shared GUIThread As Thread = Nothing

    ''' <summary>
    ''' Kept in an Integer so Interlocked can swap the state atomically.
    ''' </summary>
    Private Const c_StatePending As Integer = 0
    Private Const c_StateCompletedSynchronously As Integer = 1
    Private Const c_StateCompletedAsynchronously As Integer = 2

    Private m_CompletedState As Integer = c_StatePending
    Private m_AsyncWaitHandle As ManualResetEvent
    Private m_Exception As Exception

    Private m_CancelSupported As Boolean = False
    Private m_CancelRequested As Boolean = False
    Private m_CancleLockObject As New Object
    Public Event Cancel As CancelEventHandler Implements IQuaneVelAsyncResult.Cancel

    Public Sub New(ByVal asyncCallback As AsyncCallback, ByVal state As Object, ByVal cancelsupported As Boolean)
        MyBase.new()
        m_CancelSupported = cancelsupported
        m_AsyncCallback = asyncCallback
        m_AsyncState = state
    End Sub

    ''' <summary>
    ''' Cancellation is unsupported here, so RequestCancel always returns False.
    ''' </summary>
    Public Sub New(ByVal asyncCallback As AsyncCallback, ByVal state As Object)
        MyBase.new()
        m_AsyncCallback = asyncCallback
        m_AsyncState = state
    End Sub

    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        m_AsyncCallback = Nothing
        m_AsyncState = Nothing
        m_Exception = Nothing
        If disposing AndAlso m_AsyncWaitHandle IsNot Nothing Then
            m_AsyncWaitHandle.Close()
        End If
        m_AsyncWaitHandle = Nothing
        Return MyBase.Dispose(disposing)
    End Function

    ''' <summary>
    ''' Must be called exactly once; a second call throws InvalidOperationException and keeps the
    ''' first state.
    ''' </summary>
    Public Sub SetAsCompleted(ByVal exception As Exception, ByVal completedSynchronously As Boolean)
        ' Passing null for exception means no error occurred.
        ' This is the common case

        ' If the asynchronous operation completed,
        ' then set the m_Exception field and the m_CompletedState field
        ' and set the event. When the event is set,
        ' the operation will return to its caller.

        If IsCompleted Then
            Throw New InvalidOperationException("You can set a result only once")
        End If

        ' Save the exception.
        m_Exception = exception

        ' Do the following in a specific order because
        ' IsCompleted is a completely lockless property, IsCompleted must be the last
        ' item set to avoid a race condition where IsCompleted returns true 
        ' before CompletedSynchronously can be queried for its true value.

        ' Tell any potential waiters that we are done.
        If Interlocked.Exchange(m_CompletedState, If(completedSynchronously, c_StateCompletedSynchronously, c_StateCompletedAsynchronously)) <> c_StatePending Then
            Throw New InvalidOperationException("You can set a result only once")
        End If

        ' If the event exists, signal it
        If Not m_AsyncWaitHandle Is Nothing Then
            ' The handle exists only if someone already asked for AsyncWaitHandle. Otherwise the
            ' getter later creates it already set.
            m_AsyncWaitHandle.Set()
        End If

        ' If a callback method was set, call it
        If Not m_AsyncCallback Is Nothing Then
            ' The callback runs synchronously on the completing thread, after the event is set.
            m_AsyncCallback.Invoke(Me)
        End If
    End Sub

    ' If the operation is still pending, then wait otherwise return completion data.
    Public Sub EndInvoke()

        ' If this thread (the one executing EndInvoke) is 
        ' the one that created the handle, close the handle no
        ' matter whether an exception is thrown.
        If Not IsCompleted Then
            ' NOTE: Synchronization is added here, this is not present in the IAsyncResult sample
            ' Dispatchs the waits on the GUI thread.
            If System.Threading.Thread.CurrentThread Is GUIThread Then
                ' On the UI thread this polls every 5 ms while pumping messages. Blocking there
                ' would stop any completion that is marshalled onto the UI thread from ever
                ' running.
                While Not AsyncWaitHandle.WaitOne(0, False)
                    Try
                        System.Windows.Forms.Application.DoEvents()
                    Catch ex As Exception
                        ' Errors from message handling are logged and the wait continues.
                        PWDebug.ShowData(EnumLogLevel.LEVEL1, "Error in GUI-Thread Eventhandling: " & ex.Message)
                    End Try
                    System.Threading.Thread.Sleep(5)
                End While
            Else
                AsyncWaitHandle.WaitOne()
            End If
            ' The handle is closed after the wait. A later AsyncWaitHandle read creates a new one
            ' that is already set.
            AsyncWaitHandle.Close()
            m_AsyncWaitHandle = Nothing
        End If

        ' Operation is done: if an exception occured, throw it
        If Not m_Exception Is Nothing Then
            ' This runs on every EndInvoke call. QuaneVelException passes through as is; any other
            ' exception is wrapped with the same message and the original as InnerException.
            If TypeOf m_Exception Is JALREFEN.Exceptions.QuaneVelException Then
                Throw m_Exception
            Else
                Throw New Exception(m_Exception.Message, m_Exception)
            End If
        End If
    End Sub

#Region " -- Properties -- "
    Public ReadOnly Property AsyncState() As Object Implements IAsyncResult.AsyncState
        Get
            Return m_AsyncState
        End Get
    End Property

    Public ReadOnly Property CompletedSynchronously() As Boolean Implements IAsyncResult.CompletedSynchronously
        Get
            Return Thread.VolatileRead(m_CompletedState) = c_StateCompletedSynchronously
        End Get
    End Property

    Public ReadOnly Property AsyncWaitHandle() As WaitHandle Implements IAsyncResult.AsyncWaitHandle
        Get
            ' Created lazily. CompareExchange lets only one event be published, and the losing one
            ' is closed.
            If m_AsyncWaitHandle Is Nothing Then
                Dim done As Boolean = IsCompleted
                Dim mre As New ManualResetEvent(done)
                If Interlocked.CompareExchange(m_AsyncWaitHandle, mre, Nothing) IsNot Nothing Then
                    ' Another thread created this object's event; dispose
                    ' the event we just created
                    mre.Close()
                Else
                    ' Covers completion between reading IsCompleted and publishing the event, when
                    ' SetAsCompleted found no handle to set.
                    If (Not done AndAlso IsCompleted) Then
                        ' If the operation wasn't done when we created 
                        ' the event but now it is done, set the event
                        m_AsyncWaitHandle.Set()
                    End If
                End If
            End If
            Return m_AsyncWaitHandle

        End Get
    End Property

    Public ReadOnly Property IsCompleted() As Boolean Implements IAsyncResult.IsCompleted
        Get
            Return Thread.VolatileRead(m_CompletedState) <> c_StatePending
        End Get
    End Property

    Public ReadOnly Property CanBeCanceled() As Boolean Implements IQuaneVelAsyncResult.CanBeCanceled
        Get
            Return Me.m_CancelSupported
        End Get
    End Property

    ''' <summary>
    ''' Read without the lock.
    ''' </summary>
    Public ReadOnly Property IsCancellationRequested() As Boolean Implements IQuaneVelAsyncResult.IsCancellationRequested
        Get
            Return Me.m_CancelRequested
        End Get
    End Property

    ''' <summary>
    ''' Handlers run under the lock and can veto by setting Cancel. A vetoed request is not
    ''' recorded, so a later call raises the event again. Returns True only on the call that records
    ''' the request.
    ''' </summary>
    Public Function RequestCancel() As Boolean Implements IQuaneVelAsyncResult.RequestCancel
        Dim ret As Boolean = False
        SyncLock m_CancleLockObject
            If Me.m_CancelSupported Then
                If Not Me.m_CancelRequested Then
                    Dim ev As New System.ComponentModel.CancelEventArgs(False)
                    RaiseEvent [Cancel](Me, ev)
                    Me.m_CancelRequested = Not ev.Cancel
                    ret = Me.m_CancelRequested
                End If
            End If
        End SyncLock
        Return ret
    End Function
#End Region

End Class
