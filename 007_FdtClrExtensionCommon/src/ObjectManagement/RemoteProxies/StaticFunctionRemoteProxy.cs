/*
 * Forwards each IStaticFunction call to the remote object by member name through the invocation
 * helpers of its base class. Init is a plain synchronous call, while Execute and Release follow
 * the Begin/End pattern. The IAsyncResult returned by a Begin call is the handle the caller later
 * passes to the matching End call, or to CancelExecute for an execution.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Client-side proxy for a static function in the host process; a root object that releases
    /// the remote function when disposed.
    /// </summary>
    internal class StaticFunctionRemoteProxy : RootRemoteProxy, IStaticFunction
    {
        public StaticFunctionRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        void IStaticFunction.Init(Guid staticFunctionTag, string dtmRootPath, ITrace trace, TraceEventType traceLevel)
        {
            InvokeSynchroneousMethodVoid("Init", staticFunctionTag, dtmRootPath, trace, traceLevel);
        }

        /// <summary>
        /// The progress callback travels as an ordinary argument next to the completion callback
        /// and state, so progress reports can reach the caller while the function runs.
        /// </summary>
        IAsyncResult IStaticFunction.BeginExecute(int functionId, FdtList<FunctionArgument> functionArguments, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginExecute", functionId, functionArguments, progress, callback, asyncState);
        }

        void IStaticFunction.CancelExecute(IAsyncResult asyncResult)
        {
            // Cancelling needs the IAsyncResult of the BeginExecute call it targets.
            InvokeCancelAsyncMethod("CancelExecute", asyncResult);
        }

        FunctionResult IStaticFunction.EndExecute(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FunctionResult>("EndExecute", asyncResult);
        }

        IAsyncResult IStaticFunction.BeginRelease(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginRelease", progressCallback, callback, asyncState);
        }

        void IStaticFunction.EndRelease(IAsyncResult asyncResult)
        {
            // Release has no result, so the void End helper is used instead of the generic one.
            InvokeEndAsyncMethodVoid("EndRelease", asyncResult);
        }
    }
}
