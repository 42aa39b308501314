namespace PWDO_FDT.Classes
{
    using System;

    using PWUtil5;

    /// <summary>
    /// The add-in does its work in the Begin call; the returned result is completed already.
    /// </summary>
    internal static class clsAsync
    {
        internal static IAsyncResult Completed<T>(T result, AsyncCallback callback, object state)
        {
            AsyncResult<T> ar = new AsyncResult<T>(callback, state);
            ar.SetAsCompleted(result, true);
            return ar;
        }

        internal static IAsyncResult Failed<T>(Exception error, AsyncCallback callback, object state)
        {
            AsyncResult<T> ar = new AsyncResult<T>(callback, state);
            ar.SetAsCompleted(error, true);
            return ar;
        }

        internal static T End<T>(IAsyncResult asyncResult)
        {
            return ((AsyncResult<T>)asyncResult).EndInvoke();
        }
    }
}
