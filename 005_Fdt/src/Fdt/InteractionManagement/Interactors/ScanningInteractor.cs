/*
 * Wraps a device scan as a Begin/Cancel/End triple. Begin creates an async call interactor and
 * returns it as the IAsyncResult. Cancel and End recover that interactor from the handle with
 * CheckAsyncResult before calling the wrapped method.
 */
using System;
using Fdt.Communication;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm;

namespace Fdt.InteractionManagement.Interactors
{
    internal class ScanningInteractor : Interactor<IScanning>, IScanning
    {
        #region Methods

        /// <summary>
        /// The progress callback is typed to report lists of scanned devices. It goes both into the
        /// new interactor and, together with the request, to BeginXyzPga.
        /// </summary>
        public IAsyncResult BeginScanRequest(ScanRequest request, ProgressCallback<FdtList<DeviceScanInfo>> progress, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor asyncCallInteractor = this.InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPga(this.WrappedObject.BeginScanRequest, request, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// Cancel leaves the interactor alive; only EndScanRequest disposes it.
        /// </summary>
        public void CancelScanRequest(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.CancelXyz(this.WrappedObject.CancelScanRequest);
        }

        public FdtList<DeviceScanInfo> EndScanRequest(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
            FdtList<DeviceScanInfo> result = asyncCallInteractor.EndXyz(this.WrappedObject.EndScanRequest);
            asyncCallInteractor.Dispose();
            return result;
        }

        #endregion

        #region Event Methods

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion

    }
}
