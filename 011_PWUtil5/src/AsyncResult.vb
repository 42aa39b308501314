Imports System


''' <summary>
''' Implementation of the IAsyncResult that carries a result value.
''' </summary>
Public Class AsyncResult(Of TResult)
    Inherits AsyncResultNoResult

    Private m_result As TResult = Nothing

    Public Sub New(ByVal asyncCallback As AsyncCallback, ByVal state As Object)
        MyBase.New(asyncCallback, state)
    End Sub

    ''' <summary>
    ''' The result is stored before the base call marks completion, so a waiter it releases reads
    ''' the final value.
    ''' </summary>
    Public Overloads Sub SetAsCompleted(ByVal result As TResult, ByVal completedSynchronously As Boolean)
        If IsCompleted Then
            Throw New InvalidOperationException("You can set a result only once")
        End If
        ' Save the asynchronous operation's result
        m_result = result
        ' Tell the base class that the operation completed successfully (no exception)
        MyBase.SetAsCompleted(Nothing, completedSynchronously)
    End Sub

    ''' <summary>
    ''' Shadows rather than overrides, so EndInvoke called through a base-class reference returns no
    ''' result.
    ''' </summary>
    Public Shadows Function EndInvoke() As TResult
        ' Wait until operation has completed
        MyBase.EndInvoke()
        ' Return the result (if above didn't throw)
        Return m_result
    End Function
End Class
