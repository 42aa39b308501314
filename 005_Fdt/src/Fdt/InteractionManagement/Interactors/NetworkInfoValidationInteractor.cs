/*
 * Forwards the asynchronous network-info validation calls to the wrapped INetworkInfoValidation
 * object through an async call interactor. Begin creates that interactor and hands the same object
 * back to the caller as the IAsyncResult. Cancel and End take that result, get the interactor back
 * through CheckAsyncResult, and pass the wrapped object's matching method to it.
 */
using System;
using Fdt.Dtm;
using Fdt.Dtm.Network;

namespace Fdt.InteractionManagement.Interactors
{
    internal class NetworkInfoValidationInteractor
        : Interactor<Fdt.Dtm.INetworkInfoValidation>, Fdt.Dtm.INetworkInfoValidation
    {
        public IAsyncResult BeginValidateNetworkInfo(NetworkDataInfo networkInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor =
                InfrastructureService.CreateAsyncCallInteractor(
                    this, progress, callback, asyncState);

            // The progress callback goes both to the interactor factory and to the BeginXyzPa
            // call, so progress reports pass through the interactor.
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginValidateNetworkInfo, networkInfo, progress,
                callback, asyncState);

            return asyncCallInteractor;
        }

        public void CancelValidateNetworkInfo(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);

            asyncCallInteractor.CancelXyz(WrappedObject.CancelValidateNetworkInfo);
        }

        public bool EndValidateNetworkInfo(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);

            bool result = asyncCallInteractor.EndXyz(
                WrappedObject.EndValidateNetworkInfo);
            // Dispose comes after EndXyz, so the result is read before the interactor is released.
            asyncCallInteractor.Dispose();

            return result;
        }

        #region Handling of event subscribers (intended to be overridden)

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion
    }
}
