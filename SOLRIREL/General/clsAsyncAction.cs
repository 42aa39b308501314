using System;
using PWUtil5;

namespace SOLRIREL.General
{
    /// <summary>
    /// The kernel runs its actions on the calling thread: each Begin method returns an async
    /// result that is already completed (its callback has run), and the End method hands back the
    /// result or throws the action's exception.
    /// </summary>
    internal static class clsAsyncAction
    {
        internal static IAsyncResult Completed<T>(T result, AsyncCallback callback, object state)
        {
            AsyncResult<T> ar = new AsyncResult<T>(callback, state);
            ar.SetAsCompleted(result, true);
            return ar;
        }

        internal static IAsyncResult Failed<T>(Exception exception, AsyncCallback callback, object state)
        {
            AsyncResult<T> ar = new AsyncResult<T>(callback, state);
            ((AsyncResultNoResult)ar).SetAsCompleted(exception, true);
            return ar;
        }

        internal static T End<T>(IAsyncResult asyncResult)
        {
            return ((AsyncResult<T>)asyncResult).EndInvoke();
        }
    }
}
