Imports System.Threading

''' <summary>
''' Every Begin/End pair of the frame runs through AsyncResultFactory.
''' </summary>
Public Class AsyncResultTests

    ''' <summary>
    ''' Wraps a fresh AsyncResult in an ActionParameter and starts the action with it as state. The
    ''' lambda takes the AsyncResult back out so the test body can complete it.
    ''' </summary>
    Private Shared Function Start(action As Action(Of AsyncResult(Of Boolean))) As IAsyncResult
        Return AsyncResultFactory.StartAction(New ActionParameter(New AsyncResult(Of Boolean)(Nothing, Nothing)),
                                              Sub(state) action(CType(CType(state, ActionParameter).AsyncResult, AsyncResult(Of Boolean))))
    End Function

    <Fact>
    Public Sub EndActionWaitsForTheActionAndReturnsItsResult()
        Dim ar As IAsyncResult = Start(Sub(result)
                                           ' The delay makes EndActionBool actually wait for the
                                           ' completion.
                                           Thread.Sleep(50)
                                           result.SetAsCompleted(True, False)
                                       End Sub)

        Assert.True(AsyncResultFactory.EndActionBool(ar))
    End Sub

    <Fact>
    Public Sub AnExceptionOfTheActionIsThrownByEndActionWithTheOriginalInside()
        Dim ar As IAsyncResult = Start(Sub(result) result.SetAsCompleted(New InvalidOperationException("no device"), False))

        ' Other exceptions come back wrapped, with the original as the inner exception.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() AsyncResultFactory.EndActionBool(ar))
        Assert.IsType(Of InvalidOperationException)(ex.InnerException)

        Dim qv As IAsyncResult = Start(Sub(result) result.SetAsCompleted(New JALREFEN.Exceptions.QuaneVelException("kernel"), False))
        ' A QuaneVelException, in contrast, is thrown as it is, without wrapping.
        Assert.Throws(Of JALREFEN.Exceptions.QuaneVelException)(Sub() AsyncResultFactory.EndActionBool(qv))
    End Sub

    <Fact>
    Public Sub ASecondCompletionIsRefusedAndTheFirstOutcomeStays()
        Dim done As New AsyncResult(Of Boolean)(Nothing, Nothing)
        done.SetAsCompleted(True, False)
        ' The second completion throws, and the stored result stays True.
        Assert.Throws(Of InvalidOperationException)(Sub() done.SetAsCompleted(False, False))
        Assert.True(AsyncResultFactory.EndActionBool(done))

        Dim failed As New AsyncResult(Of Boolean)(Nothing, Nothing)
        failed.SetAsCompleted(New InvalidOperationException("no device"), False)
        ' The same holds for failures: the late TimeoutException is refused, and End still reports
        ' the first exception.
        Assert.Throws(Of InvalidOperationException)(Sub() failed.SetAsCompleted(New TimeoutException("late"), False))
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() AsyncResultFactory.EndActionBool(failed))
        Assert.IsType(Of InvalidOperationException)(ex.InnerException)
    End Sub

End Class
