/*
 * Wraps a DTM information object. DTM info, device identification, icons and bitmaps are fetched
 * through synchronous call interactors, while the supported-types query runs as a Begin/End pair
 * through an async call interactor. The interactor returned from Begin is itself the IAsyncResult
 * that must be handed back to End.
 */
using System;
using System.Drawing;
using Fdt.Dtm;
using Fdt.Frame;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
    internal class DtmInformationInteractor : Interactor<IDtmInformation>, IDtmInformation
    {
        #region Methods

        public DtmInfo GetDtmInfo()
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.GetDtmInfo);
        }

        #region BeginGetSupportedTypes

        /// <summary>
        /// The async call interactor is created with the caller's progress, callback and state,
        /// then starts the wrapped BeginGetSupportedTypes via BeginXyzPa. Returning the interactor
        /// instead of the wrapped IAsyncResult means callers hold the interactor.
        /// </summary>
        public IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor asyncCallInteractor = this.InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(this.WrappedObject.BeginGetSupportedTypes, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// CheckAsyncResult turns the handle back into its interactor. Dispose runs only after
        /// EndXyz has returned the result, so the result is taken before the interactor is
        /// released.
        /// </summary>
        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
            FdtList<TypeInfo> result = asyncCallInteractor.EndXyz(this.WrappedObject.EndGetSupportedTypes);
            asyncCallInteractor.Dispose();
            return result;
        }

        #endregion

        /// <summary>
        /// Both arguments are forwarded as given to the wrapped GetDeviceIdentInfo.
        /// </summary>
        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid dtmDeviceTypeId, BusCategory busCategory)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.GetDeviceIdentInfo, dtmDeviceTypeId, busCategory);
        }

        public Icon GetFdtIcon(string id)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.GetFdtIcon, id);
        }

        public Bitmap GetFdtBitmap(string id)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.GetFdtBitmap, id);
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
