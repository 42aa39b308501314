/*
 * Wraps an IDtmMessaging so that its property read and its asynchronous send go through helpers
 * from InfrastructureService. BeginSendMessages returns the async helper as the IAsyncResult.
 * CancelSendMessages and EndSendMessages both recover it with CheckAsyncResult, but only
 * EndSendMessages disposes it, so a cancel leaves disposal to End.
 */
using System;
using Fdt.Dtm;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
	internal class DtmMessagingInteractor : Interactor<IDtmMessaging>, IDtmMessaging
    {
        #region Properties

        public Dtm.DtmMessageTypes PrivateMessageTypes
        {
            get
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                return interactionHelper.PropertyGet("PrivateMessageTypes", () => WrappedObject.PrivateMessageTypes);
            }
        }

        #endregion

        #region Methods

        public IAsyncResult BeginSendMessages(FdtList<Fdt.Dtm.DtmRequestMessage> requests, ProgressCallback<FdtList<Fdt.Dtm.DtmResponseMessage>> progress, AsyncCallback callback, object asyncState)
        {
            var interactionHelper = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);

            // The request list and the typed progress callback are passed through together with
            // the plain callback and the state.
            interactionHelper.BeginXyzPga(WrappedObject.BeginSendMessages, requests, progress, callback, asyncState);

            return interactionHelper;
        }

        public void CancelSendMessages(IAsyncResult asyncResult)
        {
            var interactionHelper = CheckAsyncResult(asyncResult);

            // Cancels through the recovered helper without disposing it.
            interactionHelper.CancelXyz(WrappedObject.CancelSendMessages);
        }

        public FdtList<Fdt.Dtm.DtmResponseMessage> EndSendMessages(IAsyncResult asyncResult)
        {
            var interactionHelper = CheckAsyncResult(asyncResult);

            FdtList<Fdt.Dtm.DtmResponseMessage> result = interactionHelper.EndXyz(WrappedObject.EndSendMessages);

            // The helper is disposed after the result is taken, which ends its part in this call.
            interactionHelper.Dispose();

            return result;
        }

        #endregion

        #region Event Handling

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion
    }
}
