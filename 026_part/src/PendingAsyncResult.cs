using System;
using MelmeNix.Runtime.Utilities;

/// <summary>
/// An asynchronous FDT 2 call with its request, completed with the response (SetComplete) or with an error
/// (ForwardException); WaitForResult waits for either and throws the error.
/// </summary>
internal class PendingAsyncResult<TInput, TResult> : AsyncResult
{
    private TResult result;

    public PendingAsyncResult(AsyncCallback callback, object asyncState, TInput inputData)
        : base(callback, asyncState)
    {
        InputData = inputData;
    }

    public TInput InputData { get; private set; }

    public void SetComplete(TResult value)
    {
        result = value;
        SetComplete();
    }

    public TResult WaitForResult()
    {
        AsyncWaitHandle.WaitOne();
        ThrowForwardedException();
        return result;
    }
}
