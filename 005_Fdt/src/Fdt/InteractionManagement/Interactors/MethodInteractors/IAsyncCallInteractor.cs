using System;
using Fdt.Communication;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// One asynchronous call on a wrapped object. It is the IAsyncResult the caller gets back: the
    /// wrapped object's callback and progress reach the caller through the invocation thread.
    /// The suffix of each Begin method names the parameters after the arguments: A (callback and
    /// state), Pa (progress, callback and state), Pga (typed progress, callback and state), Psa
    /// (progress, subscription callback, callback and state), AbPa (abort callback, progress,
    /// callback and state).
    /// </summary>
    internal interface IAsyncCallInteractor : IAsyncResult, IDisposable
    {
        void BeginXyzA(Func<AsyncCallback, object, IAsyncResult> begin, AsyncCallback callback, object asyncState);

        void BeginXyzA<TArg1>(Func<TArg1, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, AsyncCallback callback, object asyncState);

        void BeginXyzA<TArg1, TArg2>(Func<TArg1, TArg2, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, AsyncCallback callback, object asyncState);

        void BeginXyzA<TArg1, TArg2, TArg3>(Func<TArg1, TArg2, TArg3, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, TArg3 arg3, AsyncCallback callback, object asyncState);

        void BeginXyzA<TArg1, TArg2, TArg3, TArg4>(Func<TArg1, TArg2, TArg3, TArg4, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, AsyncCallback callback, object asyncState);

        void BeginXyzPa(Func<ProgressCallback, AsyncCallback, object, IAsyncResult> begin, ProgressCallback progress, AsyncCallback callback, object asyncState);

        void BeginXyzPa<TArg1>(Func<TArg1, ProgressCallback, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, ProgressCallback progress, AsyncCallback callback, object asyncState);

        void BeginXyzPa<TArg1, TArg2>(Func<TArg1, TArg2, ProgressCallback, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, ProgressCallback progress, AsyncCallback callback, object asyncState);

        void BeginXyzPa<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7, TArg8, TArg9, TArg10>(
            BeginMethodPa<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7, TArg8, TArg9, TArg10> begin,
            TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5, TArg6 arg6, TArg7 arg7, TArg8 arg8, TArg9 arg9, TArg10 arg10,
            ProgressCallback progress, AsyncCallback callback, object asyncState);

        void BeginXyzPga<TArg1, TProgress>(Func<TArg1, ProgressCallback<TProgress>, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, ProgressCallback<TProgress> progress, AsyncCallback callback, object asyncState);

        void BeginXyzPga<TArg1, TArg2, TProgress>(Func<TArg1, TArg2, ProgressCallback<TProgress>, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, ProgressCallback<TProgress> progress, AsyncCallback callback, object asyncState);

        void BeginXyzPsa<TArg1>(Func<TArg1, ProgressCallback, SubscriptionCallback, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, ProgressCallback progress, SubscriptionCallback subscriptionCallback, AsyncCallback callback, object asyncState);

        void BeginXyzAbPa<TArg1>(Func<TArg1, AbortCallback, ProgressCallback, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState);

        void CancelXyz(Action<IAsyncResult> cancel);

        void EndXyz(Action<IAsyncResult> end);

        TResult EndXyz<TResult>(Func<IAsyncResult, TResult> end);

        void SignalAsyncCallback();

        void SignalAsyncProgress(ProgressInfo progressInfo);

        void SignalAsyncProgress<T>(ProgressInfo<T> progressInfo);
    }
}
