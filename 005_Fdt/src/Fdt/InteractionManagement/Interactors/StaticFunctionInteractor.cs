/*
 * Wraps a loaded static function so each IStaticFunction call goes through a call interactor that
 * InfrastructureService makes for this root interactor. The wrapped object's own method is passed
 * in as a delegate. Init runs as a synchronous call. Execute and Release follow the Begin/End
 * pattern: the async call interactor made at Begin is itself the IAsyncResult handed to the
 * caller, and the matching End checks it, ends it and disposes it.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides the root interactor of a loaded static function, which interacts IStaticFunction.
    /// </summary>
    internal class StaticFunctionInteractor : RootInteractor<IStaticFunction>, IStaticFunction
    {
        public void Init(Guid staticFunctionTag, string dtmRootPath, ITrace trace, TraceEventType traceLevel)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall<Guid, string, ITrace, TraceEventType>(WrappedObject.Init, staticFunctionTag, dtmRootPath, trace, traceLevel);
        }

        /// <summary>
        /// The progress callback, completion callback and state go both to the interactor factory
        /// and on to the wrapped BeginExecute.
        /// </summary>
        public IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> functionArguments, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginExecute, functionId, functionArguments, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// Cancel leaves the interactor alive, so EndExecute is still the call that disposes it.
        /// </summary>
        public void CancelExecute(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.CancelXyz(WrappedObject.CancelExecute);
        }

        public FunctionResult EndExecute(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            FunctionResult result = asyncCallInteractor.EndXyz(WrappedObject.EndExecute);
            // The interactor is disposed only after EndXyz has returned the result.
            asyncCallInteractor.Dispose();
            return result;
        }

        public IAsyncResult BeginRelease(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progressCallback, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginRelease, progressCallback, callback, asyncState);
            return asyncCallInteractor;
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndRelease);
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// No events of the static function are hooked, so both hooks are empty.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
