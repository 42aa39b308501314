/*
 * Wraps IOnlineOperation so each call on the wrapped object goes through an interactor from
 * InfrastructureService. Device reads and writes follow a Begin/Cancel/End pattern, and status
 * reads follow a Begin/End pattern. Begin creates an async call interactor, starts the wrapped
 * Begin method through it, and returns that interactor as the IAsyncResult. Cancel and End take
 * the same object back, check it with CheckAsyncResult, and forward to the wrapped Cancel or End
 * method. Only End disposes the interactor. DeviceStatusChanged is relayed from the wrapped object
 * through an event interactor.
 */
using System;
using System.Runtime.InteropServices;
using Fdt.ClrExtension.Container;
using Fdt.Dtm;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
    [InternalComponent]
    internal class OnlineOperationInteractor : Interactor<IOnlineOperation>, IOnlineOperation
    {
        #region Public properties

        #region SupportedTransfers
        /// <summary>
        /// Only a getter exists, so this property is read-only through the wrapper as well; reads
        /// go through a property interactor under the literal name SupportedTransfers.
        /// </summary>
        public SupportedTransfer SupportedTransfers
        {
            get
            {
                var interactor = InfrastructureService.CreatePropertyInteractor(this);
                return interactor.PropertyGet("SupportedTransfers", () => WrappedObject.SupportedTransfers);
            }
        }
        #endregion

        #endregion

        #region Public Methods

        #region ReadDataFromDevice

        public IAsyncResult BeginReadDataFromDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // progress, callback and asyncState go both to CreateAsyncCallInteractor and to
            // BeginXyzPa. The returned interactor, not any IAsyncResult of the wrapped object, is
            // what callers must pass to Cancel and End.
            var interactor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            interactor.BeginXyzPa(WrappedObject.BeginReadDataFromDevice, progress, callback, asyncState);
            return interactor;
        }

        public void CancelReadDataFromDevice(IAsyncResult asyncResult)
        {
            // CheckAsyncResult recovers the interactor from the caller's IAsyncResult. Cancel does
            // not dispose it, so EndReadDataFromDevice is still the call that releases it.
            var interactor = CheckAsyncResult(asyncResult);
            interactor.CancelXyz(WrappedObject.CancelReadDataFromDevice);
        }

        public void EndReadDataFromDevice(IAsyncResult asyncResult)
        {
            var interactor = CheckAsyncResult(asyncResult);
            // Dispose comes after EndXyz so the interactor is still alive while the wrapped End
            // method runs.
            interactor.EndXyz(WrappedObject.EndReadDataFromDevice);
            interactor.Dispose();
        }
        #endregion

        #region WriteDataToDevice

        public IAsyncResult BeginWriteDataToDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var interactor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            interactor.BeginXyzPa(WrappedObject.BeginWriteDataToDevice, progress, callback, asyncState);
            return interactor;
        }

        public void CancelWriteDataToDevice(IAsyncResult asyncResult)
        {
            var interactor = CheckAsyncResult(asyncResult);
            interactor.CancelXyz(WrappedObject.CancelWriteDataToDevice);
        }

        public void EndWriteDataToDevice(IAsyncResult asyncResult)
        {
            var interactor = CheckAsyncResult(asyncResult);
            // The same order as the read: finish through the interactor first, then dispose it.
            interactor.EndXyz(WrappedObject.EndWriteDataToDevice);
            interactor.Dispose();
        }
        #endregion

        #region ReadDeviceStatus

        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var interactor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            interactor.BeginXyzPa(WrappedObject.BeginReadDeviceStatus, progress, callback, asyncState);
            return interactor;
        }

        public DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult)
        {
            var interactor = CheckAsyncResult(asyncResult);
            // The status is kept in a local so the interactor can be disposed before the value is
            // returned.
            var deviceStatus = interactor.EndXyz(WrappedObject.EndReadDeviceStatus);
            interactor.Dispose();
            return deviceStatus;
        }
        #endregion
        #endregion

        #region Events

        #region DeviceStatusChanged
        public event DeviceStatusChangedEventHandler DeviceStatusChanged;

        /// <summary>
        /// Forwards the wrapped object's DeviceStatusChanged to subscribers of this class's event,
        /// packing the two arguments in handler parameter order.
        /// </summary>
        private void InvokeDeviceStatusChanged(Guid dtmSystemTag, DeviceStatus newDeviceStatus)
        {
            var interactor = InfrastructureService.CreateEventInteractor(this);
            interactor.EventInvoke("DeviceStatusChanged", DeviceStatusChanged, new object[] {dtmSystemTag, newDeviceStatus});
        }
        #endregion
        #endregion
        #region Overrides of Interactor
        protected override void AddEventHandlers()
        {
            WrappedObject.DeviceStatusChanged += InvokeDeviceStatusChanged;
        }

        protected override void RemoveEventHandlers()
        {
            WrappedObject.DeviceStatusChanged -= InvokeDeviceStatusChanged;
        }
        #endregion
    }
}
