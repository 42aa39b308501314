' Runs worker methods on the thread pool or through a GUI-thread invoker, and keeps a shared,
' lock-guarded list of every started action with its state. StartAction wraps the caller's
' ActionParameter and callback in an ActionParameterObserveItem, adds it to the list and queues
' ActionObserveExecuter. The executer records the running thread, calls the real callback and
' removes the item when the callback returns. An item whose callback threw stays listed with its
' exception. Each list or state change bumps a counter, so observers can notice changes and then
' read a snapshot. EndAction casts a handle back to AsyncResultNoResult or AsyncResult(Of T) and
' waits for it to complete.
Imports JALREFEN.Enumerations
Imports JALREFEN.Exceptions
Imports JALREFEN.Interfaces
Imports System
Imports System.Collections.ObjectModel
Imports System.Threading


#Region " Params "
''' <summary>
''' Base payload handed to an action callback: the IAsyncResult the action reports to and the id of
''' the invocation, both set only by the constructors.
''' </summary>
Public Class ActionParameter
    Inherits clsBase
    Private m_AsyncResult As IAsyncResult = Nothing
    ''' <summary>
    ''' Stays empty when the single-argument constructor is used.
    ''' </summary>
    Private m_InvokeId As String = ""

    Public Sub New(ByVal asyncresult As IAsyncResult)
        MyBase.New()
        m_AsyncResult = asyncresult
    End Sub

    Public Sub New(ByVal asyncresult As IAsyncResult, ByVal invokeid As String)
        MyBase.New()
        m_AsyncResult = asyncresult
        m_InvokeId = invokeid
    End Sub

    ''' <summary>
    ''' Only the reference is dropped; the result handle itself is not disposed here.
    ''' </summary>
    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        m_AsyncResult = Nothing
        Return MyBase.Dispose(disposing)
    End Function

    Public ReadOnly Property AsyncResult() As IAsyncResult
        Get
            Return m_AsyncResult
        End Get
    End Property

    Public ReadOnly Property InvokeId() As String
        Get
            Return m_InvokeId
        End Get
    End Property
End Class


''' <summary>
''' Adds one read-only result value fixed at construction; the Result2 to Result7 classes below
''' follow the same pattern with more values.
''' </summary>
Public Class ActionParameterResult1(Of TResult1)
    Inherits ActionParameter
    Public ReadOnly Result1 As TResult1

    Public Sub New(ByVal asyncresult As IAsyncResult, ByVal invokeid As String, ByVal result1 As TResult1)
        MyBase.New(asyncresult, invokeid)
        Me.Result1 = result1
    End Sub
End Class


Public Class ActionParameterResult2(Of TResult1, TResult2)
    Inherits ActionParameter
    Public ReadOnly Result1 As TResult1
    Public ReadOnly Result2 As TResult2

    Public Sub New(ByVal asyncresult As IAsyncResult, ByVal invokeid As String, ByVal result1 As TResult1, ByVal result2 As TResult2)
        MyBase.New(asyncresult, invokeid)
        Me.Result1 = result1
        Me.Result2 = result2
    End Sub
End Class


Public Class ActionParameterResult3(Of TResult1, TResult2, TResult3)
    Inherits ActionParameter
    Public ReadOnly Result1 As TResult1
    Public ReadOnly Result2 As TResult2
    Public ReadOnly Result3 As TResult3

    Public Sub New(ByVal asyncresult As IAsyncResult, ByVal invokeid As String, ByVal result1 As TResult1, ByVal result2 As TResult2, ByVal result3 As TResult3)
        MyBase.New(asyncresult, invokeid)
        Me.Result1 = result1
        Me.Result2 = result2
        Me.Result3 = result3
    End Sub
End Class


Public Class ActionParameterResult4(Of TResult1, TResult2, TResult3, TResult4)
    Inherits ActionParameter
    Public ReadOnly Result1 As TResult1
    Public ReadOnly Result2 As TResult2
    Public ReadOnly Result3 As TResult3
    Public ReadOnly Result4 As TResult4


    Public Sub New(ByVal asyncresult As IAsyncResult, ByVal invokeid As String, ByVal result1 As TResult1, ByVal result2 As TResult2, ByVal result3 As TResult3, ByVal result4 As TResult4)
        MyBase.New(asyncresult, invokeid)
        Me.Result1 = result1
        Me.Result2 = result2
        Me.Result3 = result3
        Me.Result4 = result4
    End Sub
End Class


Public Class ActionParameterResult5(Of TResult1, TResult2, TResult3, TResult4, TResult5)
    Inherits ActionParameter
    Public ReadOnly Result1 As TResult1
    Public ReadOnly Result2 As TResult2
    Public ReadOnly Result3 As TResult3
    Public ReadOnly Result4 As TResult4
    Public ReadOnly Result5 As TResult5


    Public Sub New(ByVal asyncresult As IAsyncResult, ByVal invokeid As String, ByVal result1 As TResult1, ByVal result2 As TResult2, ByVal result3 As TResult3, ByVal result4 As TResult4, ByVal result5 As TResult5)
        MyBase.New(asyncresult, invokeid)
        Me.Result1 = result1
        Me.Result2 = result2
        Me.Result3 = result3
        Me.Result4 = result4
        Me.Result5 = result5
    End Sub
End Class


Public Class ActionParameterResult6(Of TResult1, TResult2, TResult3, TResult4, TResult5, TResult6)
    Inherits ActionParameter
    Public ReadOnly Result1 As TResult1
    Public ReadOnly Result2 As TResult2
    Public ReadOnly Result3 As TResult3
    Public ReadOnly Result4 As TResult4
    Public ReadOnly Result5 As TResult5
    Public ReadOnly Result6 As TResult6


    Public Sub New(ByVal asyncresult As IAsyncResult, ByVal invokeid As String, ByVal result1 As TResult1, ByVal result2 As TResult2, ByVal result3 As TResult3, ByVal result4 As TResult4, ByVal result5 As TResult5, ByVal result6 As TResult6)
        MyBase.New(asyncresult, invokeid)
        Me.Result1 = result1
        Me.Result2 = result2
        Me.Result3 = result3
        Me.Result4 = result4
        Me.Result5 = result5
        Me.Result6 = result6
    End Sub
End Class


Public Class ActionParameterResult7(Of TResult1, TResult2, TResult3, TResult4, TResult5, TResult6, TResult7)
    Inherits ActionParameter
    Public ReadOnly Result1 As TResult1
    Public ReadOnly Result2 As TResult2
    Public ReadOnly Result3 As TResult3
    Public ReadOnly Result4 As TResult4
    Public ReadOnly Result5 As TResult5
    Public ReadOnly Result6 As TResult6
    Public ReadOnly Result7 As TResult7


    Public Sub New(ByVal asyncresult As IAsyncResult, ByVal invokeid As String, ByVal result1 As TResult1, ByVal result2 As TResult2, ByVal result3 As TResult3, ByVal result4 As TResult4, ByVal result5 As TResult5, ByVal result6 As TResult6, ByVal result7 As TResult7)
        MyBase.New(asyncresult, invokeid)
        Me.Result1 = result1
        Me.Result2 = result2
        Me.Result3 = result3
        Me.Result4 = result4
        Me.Result5 = result5
        Me.Result6 = result6
        Me.Result7 = result7
    End Sub
End Class
#End Region

''' <summary>
''' Tracking record for one started action, holding the caller's parameter and callback; its own
''' base AsyncResult is Nothing and its id is empty. Exception, Thread and ActionState are public
''' fields that the executing thread writes without taking the list lock.
''' </summary>
Friend Class ActionParameterObserveItem
    Inherits ActionParameter
    Public Exception As Exception = Nothing
    Public Thread As Thread = Nothing
    ''' <summary>
    ''' Waiting until the executer starts, then Active, or Exception if the callback threw; an item
    ''' that finishes normally is removed rather than marked.
    ''' </summary>
    Public ActionState As enumActionState = enumActionState.Waiting
    Public ReadOnly Parameter As ActionParameter = Nothing
    Public ReadOnly ActionFunction As WaitCallback = Nothing

    Public Sub New(ByVal par As ActionParameter, ByVal func As WaitCallback)
        MyBase.New(Nothing, "")
        Parameter = par
        ActionFunction = func
    End Sub

    ''' <summary>
    ''' The column order matches ToCSVString, with fields separated by semicolons.
    ''' </summary>
    Public Shared Function GetCSVHeader() As String
        Return "HashCode;ActionMethodName;State;ManagedThreadId;Exception"
    End Function

    Public Function ToCSVString() As String
        ' Example: callback Run on a target whose ToString gives Obj, active on thread 7 with no
        ' error, yields a row like 12345;Obj->Run;Active;7;-/-; which ends with a semicolon the
        ' header lacks.
        Dim ret As String = Me.GetHashCode.ToString & ";"
        If Me.ActionFunction.Target IsNot Nothing Then ret &= Me.ActionFunction.Target.ToString & "->"
        ret &= Me.ActionFunction.Method.Name & ";" & ActionState.ToString & ";"
        If Me.Thread Is Nothing Then
            ret &= "-/-;"
        Else
            ret &= Me.Thread.ManagedThreadId.ToString & ";"
        End If
        If Me.Exception Is Nothing Then
            ret &= "-/-;"
        Else
            ' Line breaks become spaces and semicolons become commas, so a message cannot split
            ' the row or shift its columns.
            ret &= Me.Exception.Message.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(";", ",") & ";"
        End If
        Return ret
    End Function
End Class


''' <summary>
''' Provides the thread worker function with conmmon results and a state of the working task.
''' </summary>
Public Class AsyncResultFactory

    Private Shared m_LockObject As New Object
    Private Shared m_ActionList As New List(Of ActionParameterObserveItem)
    ''' <summary>
    ''' Read without the lock by ChangeCount and changed only inside SetChangeCount.
    ''' </summary>
    Private Shared m_ChangeCount As Integer = 0

    ''' <summary>
    ''' Copies the list under the lock, so callers can enumerate a snapshot while other threads add
    ''' or remove actions.
    ''' </summary>
    Friend Shared ReadOnly Property ActionList() As ReadOnlyCollection(Of ActionParameterObserveItem)
        Get
            SyncLock m_LockObject
                Dim lst As New List(Of ActionParameterObserveItem)
                For Each act As ActionParameterObserveItem In m_ActionList
                    lst.Add(act)
                Next
                Return lst.AsReadOnly
            End SyncLock
        End Get
    End Property

    Friend Shared ReadOnly Property ChangeCount() As Integer
        Get
            Return m_ChangeCount
        End Get
    End Property

    ''' <summary>
    ''' Wraps from 30000 back to 1 rather than 0: 29999 becomes 30000, and the next call gives 1. It
    ''' is also called while m_LockObject is already held, which does not block because SyncLock
    ''' re-enters on the same thread.
    ''' </summary>
    Private Shared Sub SetChangeCount()
        SyncLock m_LockObject
            If m_ChangeCount < 30000 Then
                m_ChangeCount += 1
            Else
                m_ChangeCount = 1
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Monitors the thread execution with catching Exceptions
    ''' </summary>
    ''' <param name="state"></param>
    Private Shared Sub ActionObserveExecuter(ByVal state As Object)
        Dim par As ActionParameterObserveItem = Nothing
        Try
            ' If the state is not an observe item, the cast throws and par stays Nothing, so only
            ' the exception is logged.
            par = CType(state, ActionParameterObserveItem)
            par.Thread = Thread.CurrentThread
            par.ActionState = enumActionState.Active
            SetChangeCount()
            ' The real callback gets the caller's original parameter, which may be Nothing, not
            ' the tracking item.
            par.ActionFunction.Invoke(par.Parameter)
            SyncLock m_LockObject
                If m_ActionList.Contains(par) Then
                    m_ActionList.Remove(par)
                    SetChangeCount()
                End If
            End SyncLock
        Catch ex As Exception
            ' On failure the item stays in the list marked Exception, so failed actions remain
            ' visible in ActionList.
            If par IsNot Nothing Then
                par.Exception = ex
                par.ActionState = enumActionState.Exception
                SetChangeCount()
            End If
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new action in a thread
    ''' </summary>
    ''' <param name="par">Optional: you can provide a parameter that will be emitted to the actionmethod</param>
    ''' <param name="threadcallback">Method that will be running in the thread</param>
    ''' <param name="guithreadinvoker">If the method must run in the GUI-thread, you have to pass the thread-invoker (eg. Densityscreen) to this function</param>
    Public Shared Function StartAction(ByVal par As ActionParameter, ByVal threadcallback As WaitCallback, ByVal guithreadinvoker As IQuaneVelGUIThreadInvoker) As IAsyncResult
        Dim ret As IAsyncResult = Nothing
        Try
            ' The returned handle is the one the caller put in par. With no parameter, Nothing is
            ' returned and the action cannot be awaited through EndAction.
            If par IsNot Nothing Then ret = par.AsyncResult
            ' par and threadcallback are reused to hold the tracking item and the executer, so the
            ' catch block below removes the same item that was added.
            par = New ActionParameterObserveItem(par, threadcallback)
            threadcallback = AddressOf ActionObserveExecuter

            SyncLock m_LockObject
                m_ActionList.Add(CType(par, ActionParameterObserveItem))
                SetChangeCount()
            End SyncLock
            ' Without an invoker the executer runs on a pool thread; with one, it goes to
            ' BeginInvoke with the item as its single argument.
            If guithreadinvoker Is Nothing Then
                ThreadPool.QueueUserWorkItem(threadcallback, par)
            Else
                guithreadinvoker.BeginInvoke(threadcallback, New Object() {par})
            End If

        Catch ex As Exception
            ' If queuing fails after the item was added, it is removed again and the exception is
            ' passed on.
            SyncLock m_LockObject
                If m_ActionList.Contains(CType(par, ActionParameterObserveItem)) Then
                    m_ActionList.Remove(CType(par, ActionParameterObserveItem))
                    SetChangeCount()
                End If
            End SyncLock
            Throw ex
        End Try
        Return ret
    End Function

    Public Shared Function StartAction(ByVal par As ActionParameter, ByVal threadcallback As WaitCallback) As IAsyncResult
        ' These overloads always use the thread pool. The parameterless one passes no parameter,
        ' so there is nothing to wait on.
        Return StartAction(par, threadcallback, Nothing)
    End Function
    Public Shared Sub StartAction(ByVal threadcallback As WaitCallback)
        StartAction(Nothing, threadcallback)
    End Sub

    Public Shared Sub EndAction(ByVal result As IAsyncResult)
        Dim ar As AsyncResultNoResult = Nothing
        ' The cast fails for handles that are not AsyncResultNoResult or a subclass. EndInvoke
        ' blocks, pumping GUI messages when called on the GUI thread, and rethrows any exception
        ' stored at completion.
        ar = CType(result, AsyncResultNoResult)
        ar.EndInvoke()
    End Sub

    ''' <summary>
    ''' T must be a reference type, and the handle must be an AsyncResult(Of T) for that same T.
    ''' </summary>
    Public Shared Function EndAction(Of T As Class)(ByVal result As IAsyncResult) As T
        Dim ret As T = Nothing
        Dim ar As AsyncResult(Of T) = Nothing
        ar = CType(result, AsyncResult(Of T))
        ret = ar.EndInvoke()
        Return ret
    End Function
    Public Shared Function EndActionString(ByVal result As IAsyncResult) As String
        Return EndAction(Of String)(result)
    End Function
    ''' <summary>
    ''' Boolean is a value type and cannot use the Class-constrained EndAction, so this repeats its
    ''' steps for AsyncResult(Of Boolean).
    ''' </summary>
    Public Shared Function EndActionBool(ByVal result As IAsyncResult) As Boolean
        Dim ret As Boolean = False
        Dim ar As AsyncResult(Of Boolean) = Nothing
        ar = CType(result, AsyncResult(Of Boolean))
        ret = ar.EndInvoke()
        Return ret
    End Function

End Class
