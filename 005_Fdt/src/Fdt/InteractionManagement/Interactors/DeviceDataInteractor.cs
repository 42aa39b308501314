/*
 * Relays the wrapped IDeviceData to callers. One property read goes through a property interactor.
 * Three asynchronous operations (get data info, read, write) each have Begin, Cancel and End, and
 * every Begin returns its own async call interactor as the IAsyncResult. Two events of the wrapped
 * object are relayed through private handlers. The handlers are attached in AddEventHandlers and
 * detached in RemoveEventHandlers. Only End disposes an interactor; Cancel leaves it alive.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm.DataAccess;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IDeviceData.
    /// </summary>
    internal class DeviceDataInteractor : Interactor<IDeviceData>, IDeviceData
    {
        public event ModifiedInDeviceChangedEventHandler ModifiedInDeviceChanged;

        public event DataInfoChangedEventHandler DataInfoChanged;

        public ModificationInDevice ModifiedInDevice
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                // The getter lambda runs inside PropertyGet, so the wrapped value is read on each
                // access and never cached here.
                return propertyInteractor.PropertyGet("ModifiedInDevice", () => WrappedObject.ModifiedInDevice);
            }
        }

        public IAsyncResult BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            // BeginGetDataInfo takes only a plain progress callback, so the non-generic factory
            // overload and BeginXyzPa are used.
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginGetDataInfo, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public void CancelGetDataInfo(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.CancelXyz(WrappedObject.CancelGetDataInfo);
        }

        public DataInfo EndGetDataInfo(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            DataInfo result = asyncCallInteractor.EndXyz(WrappedObject.EndGetDataInfo);
            asyncCallInteractor.Dispose();
            return result;
        }

        /// <summary>
        /// The progress type ProgressCallback&lt;FdtList&lt;ResponseInfo&gt;&gt; selects the
        /// generic factory overload. Read and write then use BeginXyzPga, which carries the request
        /// list ahead of the progress callback.
        /// </summary>
        public IAsyncResult BeginRead(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPga(WrappedObject.BeginRead, readRequests, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public void CancelRead(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            // The cancel is forwarded through the same interactor that Begin returned. The caller
            // then still calls EndRead, which does the disposal.
            asyncCallInteractor.CancelXyz(WrappedObject.CancelRead);
        }

        public FdtList<ResponseInfo> EndRead(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            FdtList<ResponseInfo> result = asyncCallInteractor.EndXyz(WrappedObject.EndRead);
            // Responses come back as the list the wrapped EndRead produces; they are not matched
            // against the requests here.
            asyncCallInteractor.Dispose();
            return result;
        }

        public IAsyncResult BeginWrite(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            // Write follows the same path as read, with the write requests in place of the read
            // requests.
            asyncCallInteractor.BeginXyzPga(WrappedObject.BeginWrite, writeRequests, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public void CancelWrite(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.CancelXyz(WrappedObject.CancelWrite);
        }

        public FdtList<ResponseInfo> EndWrite(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            FdtList<ResponseInfo> result = asyncCallInteractor.EndXyz(WrappedObject.EndWrite);
            asyncCallInteractor.Dispose();
            return result;
        }

        /// <summary>
        /// Both relay handlers make a new event interactor on each raise of the event. They pass
        /// the event name, this interactor's event field, which is null when unsubscribed, and the
        /// wrapped event's arguments in order.
        /// </summary>
        private void InvokeModifiedInDeviceChanged(Guid dtmSystemTag, bool modifiedInDevice)
        {
            IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("ModifiedInDeviceChanged", ModifiedInDeviceChanged, dtmSystemTag, modifiedInDevice);
        }

        private void InvokeDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessibleData)
        {
            IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("DataInfoChanged", DataInfoChanged, dtmSystemTag, changedAccessibleData);
        }

        protected override void AddEventHandlers()
        {
            // Each += here is paired with a -= in RemoveEventHandlers using the same method group,
            // so detaching removes exactly these delegates.
            WrappedObject.ModifiedInDeviceChanged += InvokeModifiedInDeviceChanged;
            WrappedObject.DataInfoChanged += InvokeDataInfoChanged;
        }

        protected override void RemoveEventHandlers()
        {
            WrappedObject.ModifiedInDeviceChanged -= InvokeModifiedInDeviceChanged;
            WrappedObject.DataInfoChanged -= InvokeDataInfoChanged;
        }
    }
}
