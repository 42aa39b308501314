/*
 * Forwards calls made on a local proxy to an object in the surrogate process. Each synchronous
 * method, property access and Begin/End/Cancel async call becomes a MethodReference plus wrapped
 * arguments, sent through RemoteInvocation.InvokeMethod together with the proxy's ObjectReference.
 * The returned InvokeResult is checked for a remote exception, which is rethrown locally. Its
 * return value is turned into either a plain value or a proxy obtained from the
 * ManagedObjectTable. Async Begin calls register a new AsyncResultRemoteProxy in the table before
 * sending, and End or Cancel must be given that same object so its Id can be sent back. A static
 * keep-alive list holds proxies between CheckKeepAlive and a CheckAllowCollection that finds no
 * registered event handlers.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Reflection;
using Fdt.ClrExtension.Common;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;
using Fdt.ClrExtension.Exceptions;
using Fdt.Communication;

#endregion

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal abstract class RemoteProxyBase
    {
        /// <summary>
        /// Reserved method name sent by ConnectRemoteEvents as a parameterless synchronous call the
        /// first time a proxy is kept alive.
        /// </summary>
        internal const string MethodConnectRemoteEvents = "#ConnectRemoteEvents";

        /// <summary>
        /// Process-wide registry, keyed by each proxy's GetHashCode(). Because the static list
        /// holds a strong reference, a registered proxy cannot be garbage collected until
        /// CheckAllowCollection removes it under the same key.
        /// </summary>
        private static readonly SortedList<int, RemoteProxyBase> KeepAliveProxies = new SortedList<int, RemoteProxyBase>();
        /// <summary>
        /// Guards every read and write of KeepAliveProxies, since proxies on different threads add
        /// and remove themselves.
        /// </summary>
        private static readonly object KeepAliveLock = new object();

        /// <summary>
        /// True while this instance is in KeepAliveProxies. It makes CheckKeepAlive and
        /// CheckAllowCollection idempotent, so the same key is never added twice or removed when
        /// absent.
        /// </summary>
        private bool _keptAlive;
        /// <summary>
        /// Set only after the remote event connection call has returned without an exception, so
        /// the connection is made at most once per proxy.
        /// </summary>
        private bool _eventsInited;

        /// <summary>
        /// The three collaborators are stored as given. The proxy starts neither kept alive nor
        /// with remote events connected; both happen lazily in CheckKeepAlive.
        /// </summary>
        protected RemoteProxyBase(
            ObjectReference objectReference,
            IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
        {
            ManagedObjectTable = managedObjectTable;

            ObjectReference = objectReference;
            RemoteInvocation = remoteInvocation;

            _keptAlive = false;
            _eventsInited = false;
        }

        internal IManagedObjectTable ManagedObjectTable { get; private set; }

        internal ObjectReference ObjectReference { get; private set; }

        internal IGenericInvocation RemoteInvocation { get; private set; }

        /// <summary>
        /// Takes the lock so the wrapper is built while no other thread is adding or removing
        /// proxies, then hands callers a read-only collection they cannot use to alter the
        /// registry.
        /// </summary>
        internal static ReadOnlyCollection<RemoteProxyBase> GetKeepAliveProxies()
        {
            ReadOnlyCollection<RemoteProxyBase> result;
            lock (KeepAliveLock)
            {
                result = new ReadOnlyCollection<RemoteProxyBase>(KeepAliveProxies.Values);
            }
            return result;
        }

        /// <summary>
        /// Base proxies have no events and return null. Derived proxies override this to route a
        /// named event, with its arguments, to their local handlers, typically through
        /// DoRaiseEvent.
        /// </summary>
        internal virtual InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            return null;
        }

        /// <summary>
        /// Calls every subscriber of the event in invocation-list order and returns an empty
        /// InvokeResult. Passing null for a handler (no subscribers) is not an error and yields the
        /// same empty result.
        /// </summary>
        protected static InvokeResult DoRaiseEvent(
            MulticastDelegate handler,
            object[] parameters)
        {
            if (handler == null)
            {
                return new InvokeResult();
            }

            // Handlers are invoked one by one through DynamicInvoke, so the parameter array must
            // match the delegate signature. An exception from one handler propagates out of this
            // method, and the handlers after it are not called.
            var list = handler.GetInvocationList();
            foreach (var d in list)
            {
                d.DynamicInvoke(parameters);
            }

            return new InvokeResult();
        }

        /// <summary>
        /// Base answer is false, so CheckAllowCollection releases a base proxy at once. Derived
        /// proxies report whether any local event handler is still attached.
        /// </summary>
        protected virtual bool EventsIsRegisted()
        {
            return false;
        }

        /// <summary>
        /// The remote object is disposed first and only then dropped from the local table, so the
        /// ObjectReference is still known to the table while the dispose call is made.
        /// </summary>
        protected void DisposeRemoteProxy()
        {
            // Dispose in surrogate process.
            RemoteInvocation.InvokeDispose(ObjectReference);

            // Remove object and get reference. May have already been disposed by disconnect.
            ManagedObjectTable.RemoveObject(ObjectReference);
        }

        /// <summary>
        /// Pins this proxy in the static registry so it stays alive while something may still need
        /// it, for example a pending remote event. Calling it again while already kept alive does
        /// nothing.
        /// </summary>
        protected void CheckKeepAlive()
        {
            if (!_keptAlive)
            {
                // Remote events are connected before the proxy is registered. If the connection
                // call throws, _eventsInited stays false, nothing is added to the registry, and
                // the next call retries the connection.
                if (!_eventsInited)
                {
                    ConnectRemoteEvents();
                    _eventsInited = true;
                }

                // The flag is set only after the Add succeeds, so _keptAlive is true exactly when
                // this instance is in the list.
                lock (KeepAliveLock)
                {
                    KeepAliveProxies.Add(GetHashCode(), this);
                }
                _keptAlive = true;
            }
        }

        /// <summary>
        /// Undoes CheckKeepAlive only when no event handlers remain. If EventsIsRegisted still
        /// returns true, the proxy stays pinned and a later call must try again. Remote events stay
        /// connected either way.
        /// </summary>
        protected void CheckAllowCollection()
        {
            if (!_keptAlive)
            {
                return;
            }

            if (EventsIsRegisted() == false)
            {
                lock (KeepAliveLock)
                {
                    KeepAliveProxies.Remove(GetHashCode());
                }
                _keptAlive = false;
            }
        }

        #region Synchronous Invocation

        /// <summary>
        /// Parameterless form: the MethodReference is built directly and null is sent as the
        /// parameter array, without going through a ParameterAssembler.
        /// </summary>
        protected void InvokeSynchroneousMethodVoid(string methodName)
        {
            var methodReference = new MethodReference(MethodType.SynchronousMethod, methodName);

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            ProcessInvokeResult(invocationResult);
        }

        /// <summary>
        /// The overloads with arguments all follow one pattern: each argument is added to the
        /// assembler in declaration order, so that order must match the remote method's parameter
        /// list. The assembler then supplies both the MethodReference and the wrapped parameters to
        /// the shared private sender.
        /// </summary>
        protected void InvokeSynchroneousMethodVoid<TArg1>(string methodName, TArg1 arg1)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2>(string methodName, TArg1 arg1, TArg2 arg2)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2, TArg3>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2, TArg3, TArg4>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2, TArg3, TArg4, TArg5>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).Add(arg5);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5, TArg6 arg6)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).Add(arg5).Add(arg6);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5, TArg6 arg6, TArg7 arg7)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).Add(arg5).Add(arg6).Add(arg7);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7, TArg8>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5, TArg6 arg6, TArg7 arg7, TArg8 arg8)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).Add(arg5).Add(arg6).Add(arg7).Add(arg8);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7, TArg8, TArg9, TArg10>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5, TArg6 arg6, TArg7 arg7, TArg8 arg8, TArg9 arg9, TArg10 arg10)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).Add(arg5).Add(arg6).Add(arg7).Add(arg8).Add(arg9).Add(arg10);

            InvokeSynchroneousMethodVoid(assembler);
        }

        protected void InvokeSynchroneousMethodVoid<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7, TArg8, TArg9, TArg10, TArg11>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5, TArg6 arg6, TArg7 arg7, TArg8 arg8, TArg9 arg9, TArg10 arg10, TArg11 arg11)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).Add(arg5).Add(arg6).Add(arg7).Add(arg8).Add(arg9).Add(arg10).Add(arg11);

            InvokeSynchroneousMethodVoid(assembler);
        }

        /// <summary>
        /// Same as the void form, but the InvokeResult's return value is converted to TReturnValue.
        /// A missing return value yields default(TReturnValue), for example null for a reference
        /// type or 0 for int.
        /// </summary>
        protected TReturnValue InvokeSynchroneousMethod<TReturnValue>(string methodName)
        {
            var methodReference = new MethodReference(MethodType.SynchronousMethod, methodName);

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            return ProcessInvokeResult<TReturnValue>(invocationResult);
        }

        /// <summary>
        /// TReturnValue comes first among the type arguments, and the argument types follow in
        /// parameter order. The assembler is sent by the private
        /// InvokeSynchroneousMethod&lt;TReturnValue&gt; overload.
        /// </summary>
        protected TReturnValue InvokeSynchroneousMethod<TReturnValue, TArg1>(string methodName, TArg1 arg1)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1);

            return InvokeSynchroneousMethod<TReturnValue>(assembler);
        }

        protected TReturnValue InvokeSynchroneousMethod<TReturnValue, TArg1, TArg2>(string methodName, TArg1 arg1, TArg2 arg2)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2);

            return InvokeSynchroneousMethod<TReturnValue>(assembler);
        }

        protected TReturnValue InvokeSynchroneousMethod<TReturnValue, TArg1, TArg2, TArg3>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3);

            return InvokeSynchroneousMethod<TReturnValue>(assembler);
        }

        protected TReturnValue InvokeSynchroneousMethod<TReturnValue, TArg1, TArg2, TArg3, TArg4>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4);

            return InvokeSynchroneousMethod<TReturnValue>(assembler);
        }

        protected TReturnValue InvokeSynchroneousMethod<TReturnValue, TArg1, TArg2, TArg3, TArg4, TArg5>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).Add(arg5);

            return InvokeSynchroneousMethod<TReturnValue>(assembler);
        }

        #endregion

        #region Async Invocation

        /// <summary>
        /// All Begin overloads add the ordinary arguments first, then an optional progress
        /// callback, abort or subscription callback, and finally the AsyncCallback and state
        /// through AddAsync. The private InvokeBeginAsyncMethod then creates the IAsyncResult the
        /// caller receives.
        /// </summary>
        protected IAsyncResult InvokeBeginAsyncMethod(string methodName, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        protected IAsyncResult InvokeBeginAsyncMethod<TArg1>(string methodName, TArg1 arg1, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        protected IAsyncResult InvokeBeginAsyncMethod<TArg1, TArg2>(string methodName, TArg1 arg1, TArg2 arg2, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).Add(arg2).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        protected IAsyncResult InvokeBeginAsyncMethod<TArg1, TArg2, TArg3>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        protected IAsyncResult InvokeBeginAsyncMethod<TArg1, TArg2, TArg3, TArg4>(string methodName, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        /// <summary>
        /// The progress callback is added before AddAsync, matching the argument order used by the
        /// Begin overloads that also carry plain arguments.
        /// </summary>
        protected IAsyncResult InvokeBeginAsyncMethod(string methodName, ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.AddProgress(progressCallback).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        protected IAsyncResult InvokeBeginAsyncMethod<TArg1>(string methodName, TArg1 arg1, ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).AddProgress(progressCallback).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        protected IAsyncResult InvokeBeginAsyncMethod<TArg1, TArg2>(string methodName, TArg1 arg1, TArg2 arg2, ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).Add(arg2).AddProgress(progressCallback).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        protected IAsyncResult InvokeBeginAsyncMethod<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7, TArg8, TArg9, TArg10>(
            string methodName,
            TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5,
            TArg6 arg6, TArg7 arg7, TArg8 arg8, TArg9 arg9, TArg10 arg10, 
            ProgressCallback progressCallback,
            AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).Add(arg2).Add(arg3).Add(arg4).Add(arg5).Add(arg6).Add(arg7).Add(arg8).Add(arg9).Add(arg10)
                .AddProgress(progressCallback).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        /// <summary>
        /// Variant with a typed ProgressCallback&lt;TResponse&gt;. TResponse only selects the
        /// AddProgress overload and is not otherwise used here.
        /// </summary>
        protected IAsyncResult InvokeBeginAsyncMethod<TResponse, TArg1>(string methodName, TArg1 arg1, ProgressCallback<TResponse> progressCallback, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).AddProgress(progressCallback).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        protected IAsyncResult InvokeBeginAsyncMethod<TResponse, TArg1, TArg2>(string methodName, TArg1 arg1, TArg2 arg2, ProgressCallback<TResponse> progressCallback, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).Add(arg2).AddProgress(progressCallback).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        /// <summary>
        /// The abort callback is added as an ordinary argument after the progress callback and
        /// before the async callback and state.
        /// </summary>
        protected IAsyncResult InvokeBeginAsyncMethod<TArg1>(string methodName, TArg1 arg1, ProgressCallback progressCallback, AbortCallback abortCallback, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).AddProgress(progressCallback).Add(abortCallback).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        /// <summary>
        /// Same shape as the abort variant, with a SubscriptionCallback in that position instead.
        /// </summary>
        protected IAsyncResult InvokeBeginAsyncMethod<TArg1>(string methodName, TArg1 arg1, ProgressCallback progressCallback, SubscriptionCallback subscriptionCallback, AsyncCallback callback, object asyncState)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.AsyncBegin, methodName);
            assembler.Add(arg1).AddProgress(progressCallback).Add(subscriptionCallback).AddAsync(callback, asyncState);

            return InvokeBeginAsyncMethod(assembler);
        }

        /// <summary>
        /// Only the AsyncResultRemoteProxy returned by a Begin call from this class is accepted;
        /// any other IAsyncResult, or null, is rejected with ArgumentException before anything is
        /// sent.
        /// </summary>
        protected void InvokeEndAsyncMethodVoid(string name, IAsyncResult asyncResult)
        {
            var asyncProxy = asyncResult as AsyncResultRemoteProxy;
            if (asyncProxy == null)
            {
                throw new ArgumentException("Invalid async result");
            }

            // The End call is described by a fixed signature of one IAsyncResult parameter, and
            // the Id of the Begin call is sent as AsyncResultReference instead of as an argument,
            // so the parameter array is null.
            var methodReference = new MethodReference(MethodType.AsyncEnd, name, new[] { typeof(IAsyncResult).AssemblyQualifiedName })
            {
                AsyncResultReference = asyncProxy.Id
            };

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            ProcessInvokeResult(invocationResult);
        }

        /// <summary>
        /// Typed End: identical request to InvokeEndAsyncMethodVoid, with the remote return value
        /// converted to TResult, or default(TResult) when none comes back.
        /// </summary>
        protected TResult InvokeEndAsyncMethod<TResult>(string name, IAsyncResult asyncResult)
        {
            var asyncProxy = asyncResult as AsyncResultRemoteProxy;
            if (asyncProxy == null)
            {
                throw new ArgumentException("Invalid async result");
            }

            var methodReference = new MethodReference(MethodType.AsyncEnd, name, new[] { typeof(IAsyncResult).AssemblyQualifiedName })
            {
                AsyncResultReference = asyncProxy.Id
            };

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            return ProcessInvokeResult<TResult>(invocationResult);
        }

        /// <summary>
        /// Requires the IAsyncResult from the matching Begin call. Any other IAsyncResult, or null,
        /// is rejected with ArgumentException before the request is sent.
        /// </summary>
        protected void InvokeCancelAsyncMethod(string name, IAsyncResult asyncResult)
        {
            var asyncProxy = asyncResult as AsyncResultRemoteProxy;
            if (asyncProxy == null)
            {
                throw new ArgumentException("Invalid async result");
            }

            // Cancel uses the same single IAsyncResult signature and reference as End, with
            // MethodType.AsyncCancel.
            var methodReference = new MethodReference(MethodType.AsyncCancel, name, new[] { typeof(IAsyncResult).AssemblyQualifiedName })
            {
                AsyncResultReference = asyncProxy.Id
            };

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            ProcessInvokeResult(invocationResult);
        }
        
        #endregion

        #region Synchronous Invocation on interface type

        /// <summary>
        /// Passes the interface's assembly-qualified name as the fourth MethodReference argument,
        /// so the call names the member as declared on TInterface rather than only by method name.
        /// </summary>
        protected void InvokeSynchroneousMethodVoidOnInterface<TInterface>(
            string methodName)
        {
            var methodReference = new MethodReference(
                MethodType.SynchronousMethod, 
                methodName,
                null,
                typeof(TInterface).AssemblyQualifiedName);

            // The invocation result is checked for a remote exception here.
            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            ProcessInvokeResult(invocationResult);
        }

        /// <summary>
        /// Same interface-qualified request as the void form, returning the converted remote return
        /// value or default(TReturnValue).
        /// </summary>
        protected TReturnValue InvokeSynchroneousMethodOnInterface<TReturnValue, TInterface>(
            string methodName)
        {
            var methodReference = new MethodReference(
                MethodType.SynchronousMethod, 
                methodName,
                null, 
                typeof(TInterface).AssemblyQualifiedName);

            var processResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            return ProcessInvokeResult<TReturnValue>(processResult);
        }

        /// <summary>
        /// Here the interface type goes into the ParameterAssembler, and the shared private sender
        /// performs the call.
        /// </summary>
        protected TReturnValue InvokeSynchroneousMethodOnInterface<TReturnValue, TInterface, TArg1>(
            string methodName,
            TArg1 arg1)
        {
            var assembler = new ParameterAssembler(ManagedObjectTable, MethodType.SynchronousMethod, methodName, typeof(TInterface));
            assembler.Add(arg1);

            return InvokeSynchroneousMethod<TReturnValue>(assembler);
        }

        #endregion

        #region Get/Set Property

        /// <summary>
        /// A property read is sent as MethodType.PropertyGet with no signature and no parameters.
        /// The value comes back like a method's return value.
        /// </summary>
        protected TPropertyType InvokePropertyGet<TPropertyType>(
            string propertyName)
        {
            var methodReference = new MethodReference(MethodType.PropertyGet, propertyName);

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            return ProcessInvokeResult<TPropertyType>(invocationResult);

        }

        /// <summary>
        /// Property read qualified by TInterface's assembly-qualified name, in the same way as the
        /// interface method calls.
        /// </summary>
        protected TPropertyType InvokePropertyGetOnInterface<TInterface, TPropertyType>(
            string propertyName)
        {
            var methodReference = new MethodReference(MethodType.PropertyGet, propertyName, null, typeof(TInterface).AssemblyQualifiedName);

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            return ProcessInvokeResult<TPropertyType>(invocationResult);
        }

        /// <summary>
        /// Sends one argument, wrapped by the ManagedObjectTable, as a PropertySet call whose
        /// one-entry signature is the property type.
        /// </summary>
        protected void InvokePropertySet<TPropertyType>(
            string propertyName,
            TPropertyType value)
        {
            // The signature uses the compile-time type TPropertyType, not value's runtime type:
            // with TPropertyType object and a string value, the signature names System.Object.
            var methodReference = new MethodReference(
                MethodType.PropertySet,
                propertyName,
                new[]{typeof(TPropertyType).AssemblyQualifiedName});

            var parameterCarrier = ManagedObjectTable.WrapArgument(value);

            // The result of the set is inspected, so a remote exception during the set is
            // rethrown here.
            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                new[] { parameterCarrier });

            ProcessInvokeResult(invocationResult);
        }

        #endregion

        #region Shared Implementatin

        /// <summary>
        /// Turns a returned ParameterCarrier into a local value. A null carrier gives
        /// default(TReturnValue).
        /// </summary>
        protected TReturnValue ProcessReturnValue<TReturnValue>(ParameterCarrier returnValueCarrier)
        {
            if (returnValueCarrier == null)
            {
                return default(TReturnValue);
            }

            // A carrier holding an object reference is mapped through the table, which yields a
            // local proxy for the remote object. Any other carrier is resolved to its value.
            var result = returnValueCarrier.IsObjectReference
                             ? ManagedObjectTable.GetOrAddRemoteObject(returnValueCarrier.ResolveObjectReference())
                             : ParameterCarrier.Resolve(returnValueCarrier);

            // Plain cast, so TReturnValue must fit the resolved object: a boxed long cannot be
            // unboxed as int, and a proxy must implement the requested type, otherwise
            // InvalidCastException is thrown.
            return (TReturnValue)result;
        }

        /// <summary>
        /// Used by void calls: only the exception is checked and any return value is ignored.
        /// </summary>
        private static void ProcessInvokeResult(InvokeResult invocationResult)
        {
            CheckInvokeResultForException(invocationResult);
        }

        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "The exception here could be any type.")]
        private static void CheckInvokeResultForException(InvokeResult invocationResult)
        {
            // Any exception from the surrogate process is wrapped in a
            // ClrExtensionException which holds the deserialized remote exception.

            if (invocationResult.Exception == null)
            {
                return;
            }

            // Stays null until one of the branches below picks the exception; the final throw
            // relies on every path assigning it.
            Exception exceptionToThrow = null;

            // If the remote exception cannot be reconstructed locally, null is returned and only
            // its type name and message text survive, in a ClrExtensionException.
            var remoteException = ExceptionInfo.Resolve(invocationResult.Exception);

            if (remoteException == null)
            {
                // Failed to deserialize remote exception

                var apologies = string.Format(CultureInfo.InvariantCulture, "The target object in the surrogate process has thrown an exception which cannot be deserialized in the calling process.\nException Type : {0}\nException Message : {1}", invocationResult.Exception.ExceptionType, invocationResult.Exception.Message);
                exceptionToThrow = new ClrExtensionException(apologies);
            }
            else
            {
                // Wrap the remote exception 
                string message = "The target object in the surrogate process has thrown an exception. See the inner exception for information about the original cause of the problem.";
                var surrogateException = new ClrExtensionException(message, remoteException);

                // Example: a remote InvalidOperationException("x") is thrown here as a new
                // InvalidOperationException("x"). Its InnerException is the ClrExtensionException,
                // whose InnerException is the remote exception, so callers catching
                // InvalidOperationException still catch it.
                var exceptionType = remoteException.GetType();

                // GetConstructor with a type array looks only at public instance constructors, so
                // a type whose (string, Exception) constructor is not public falls back to the
                // ClrExtensionException.
                System.Reflection.ConstructorInfo constructorInfo = exceptionType.GetConstructor(new[] { typeof(string), typeof(Exception) });
                if (constructorInfo != null)
                {
                    // If the remote exception has the standard constructor, wrap the surrogate exception
                    // in a new exception of the remote type, thus preserving the remote exception type.
                    try
                    {
                        // Any exception from this call, including one the constructor itself
                        // throws and which reflection wraps, is swallowed by the catch below,
                        // which selects the fallback.
                        exceptionToThrow = (Exception)constructorInfo.Invoke(
                            new object[]
                                {
                                    remoteException.Message,
                                    surrogateException
                                });
                    }
                    catch (Exception)
                    {
                        exceptionToThrow = null;
                    }
                }

                // If there wasn't a constructor we could find, or if we failed to invoke it (probably because
                // the constructor threw an exception of its own) just report the remote exception wrapped in 
                // the proxy exception type.
                exceptionToThrow = exceptionToThrow ?? surrogateException;
            }

            throw exceptionToThrow;
        }

        /// <summary>
        /// The exception is checked before ReturnValue is read, so a failed remote call never
        /// yields a value.
        /// </summary>
        private TReturnValue ProcessInvokeResult<TReturnValue>(InvokeResult invocationResult)
        {
            CheckInvokeResultForException(invocationResult);

            var returnValueCarrier = invocationResult.ReturnValue;
            if (returnValueCarrier != null)
            {
                return ProcessReturnValue<TReturnValue>(returnValueCarrier);
            }

            return default(TReturnValue);
        }

        /// <summary>
        /// Shared sender for assembled synchronous calls: the MethodReference and wrapped
        /// parameters both come from the assembler.
        /// </summary>
        private void InvokeSynchroneousMethodVoid(ParameterAssembler assembler)
        {
            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                assembler.MethodReference,
                assembler.Parameters);

            ProcessInvokeResult(invocationResult);
        }

        private TReturnValue InvokeSynchroneousMethod<TReturnValue>(ParameterAssembler assembler)
        {
            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                assembler.MethodReference,
                assembler.Parameters);

            return ProcessInvokeResult<TReturnValue>(invocationResult);
        }

        /// <summary>
        /// The local async-result proxy is created and registered with the table before the remote
        /// Begin is sent. Its Id travels as AsyncResultReference, so completion, progress and
        /// End/Cancel can all refer to the same call.
        /// </summary>
        private IAsyncResult InvokeBeginAsyncMethod(ParameterAssembler assembler)
        {
            var remoteCall = CreateAsyncCallbackProxy(assembler.AsyncParameters);

            var methodReference = assembler.MethodReference;
            // This sets the reference on the assembler's own MethodReference object, which is the
            // one sent on the next line.
            methodReference.AsyncResultReference = remoteCall.Id;

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                assembler.Parameters);

            ProcessInvokeResult(invocationResult);

            // Returned only if the remote Begin reported no exception; otherwise the rethrown
            // exception leaves the caller without an IAsyncResult.
            return remoteCall;
        }

        /// <summary>
        /// A fresh Guid per call keeps concurrent Begin calls on the same proxy apart in the table.
        /// The proxy receives the callbacks and state collected by the assembler.
        /// </summary>
        private AsyncResultRemoteProxy CreateAsyncCallbackProxy(AsyncParameters asyncParameters)
        {
            var guid = Guid.NewGuid();
            var asyncResult = new AsyncResultRemoteProxy(guid, ManagedObjectTable, RemoteInvocation);
            asyncResult.Configure(asyncParameters);

            ManagedObjectTable.AddAsyncCall(asyncResult);

            return asyncResult;
        }

        #endregion

        /// <summary>
        /// Sends the reserved MethodConnectRemoteEvents call to the remote object. Any remote
        /// exception is rethrown, which lets CheckKeepAlive retry on its next call.
        /// </summary>
        private void ConnectRemoteEvents()
        {
            var methodReference = new MethodReference(MethodType.SynchronousMethod, MethodConnectRemoteEvents);

            var invocationResult = RemoteInvocation.InvokeMethod(
                ObjectReference,
                methodReference,
                null);

            ProcessInvokeResult(invocationResult);
            
        }
    }
}
