/*
 * Forwards IPorts calls to the wrapped object through an async call interactor, which also serves
 * as the IAsyncResult handed to the caller; the wrapped object's callback reaches the caller
 * through it.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm.Network;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IPorts.
    /// </summary>
    internal class PortsInteractor : Interactor<IPorts>, IPorts
    {
        public IAsyncResult BeginGetPortInfo(AsyncCallback callback, object asyncState)
        {
            // This call has no progress callback, so null is passed.
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginGetPortInfo, callback, asyncState);
            return asyncCallInteractor;
        }

        public PortInfo EndGetPortInfo(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            PortInfo result = asyncCallInteractor.EndXyz(WrappedObject.EndGetPortInfo);
            // Disposed only after EndXyz has returned the result.
            asyncCallInteractor.Dispose();
            return result;
        }

        /// <summary>
        /// No events of the wrapped object are forwarded.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
