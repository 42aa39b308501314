/*
 * Forwards each asynchronous Begin/End pair of ISubTopology to the wrapped ISubTopology object
 * through an IAsyncCallInteractor obtained from InfrastructureService. Each Begin method creates
 * an interactor bound to the caller's callback and state, hands it the wrapped object's matching
 * Begin method with the arguments, and returns the interactor itself as the IAsyncResult. The
 * caller must pass that same object to the matching End method. The End method checks it with
 * CheckAsyncResult, runs the wrapped End method through EndXyz, and disposes the interactor once
 * the result is in hand. Only the address-setting call passes a progress callback, and both event
 * hooks are left empty.
 */
using System;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.InteractionManagement.Logging.Loggers;

#pragma warning disable 1591

namespace Fdt.InteractionManagement.Interactors
{
    #region Implementation of ISubTopology

    internal class SubTopologyInteractor : Interactor<ISubTopology>, ISubTopology
    {
        public IAsyncResult BeginValidateAddChild(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            // The returned interactor is the IAsyncResult the caller later hands to
            // EndValidateAddChild, so the caller's callback and state are bound to it here as well
            // as forwarded to the wrapped call below.
            IAsyncCallInteractor interactor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            // The wrapped Begin method is passed as a delegate together with its arguments, so the
            // interactor, not this class, performs the call on the wrapped object.
            interactor.BeginXyzA(WrappedObject.BeginValidateAddChild, typeInfo, dtmSystemTag, dtmSystemTagOfPredecessor, callback, asyncState);
            return interactor;
        }
        public bool EndValidateAddChild(IAsyncResult asyncResult)
        {
            // The IAsyncResult must be the interactor returned by BeginValidateAddChild;
            // CheckAsyncResult turns it back into an IAsyncCallInteractor before the wrapped End
            // method is reached.
            IAsyncCallInteractor interactor = CheckAsyncResult(asyncResult);
            bool result = interactor.EndXyz(WrappedObject.EndValidateAddChild);
            // Dispose runs only after EndXyz has returned the result; if EndXyz throws, this line
            // is not reached.
            interactor.Dispose();
            return result;
        }

        public IAsyncResult BeginValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor interactor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            interactor.BeginXyzA(WrappedObject.BeginValidateRepositionChild, dtmSystemTag, dtmSystemTagOfPredecessor, callback, asyncState);
            return interactor;
        }
        public bool EndValidateRepositionChild(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor interactor = CheckAsyncResult(asyncResult);
            bool result = interactor.EndXyz(WrappedObject.EndValidateRepositionChild);
            interactor.Dispose();
            return result;
        }

        public IAsyncResult BeginChildAdded(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor interactor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            interactor.BeginXyzA(WrappedObject.BeginChildAdded, typeInfo, dtmSystemTag, dtmSystemTagOfPredecessor, callback, asyncState);
            return interactor;
        }
        public void EndChildAdded(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor interactor = CheckAsyncResult(asyncResult);
            interactor.EndXyz(WrappedObject.EndChildAdded);
            interactor.Dispose();
        }

        public IAsyncResult BeginChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor interactor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            interactor.BeginXyzA(WrappedObject.BeginChildRepositioned, dtmSystemTag, dtmSystemTagOfPredecessor, callback, asyncState);
            return interactor;
        }
        public void EndChildRepositioned(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor interactor = CheckAsyncResult(asyncResult);
            interactor.EndXyz(WrappedObject.EndChildRepositioned);
            interactor.Dispose();
        }

        public IAsyncResult BeginValidateRemoveChild(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            // The same Begin pattern as above, with one Guid fewer; BeginXyzA is given exactly the
            // arguments of the wrapped BeginValidateRemoveChild.
            IAsyncCallInteractor interactor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            interactor.BeginXyzA(WrappedObject.BeginValidateRemoveChild, dtmSystemTag, callback, asyncState);
            return interactor;
        }
        public bool EndValidateRemoveChild(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor interactor = CheckAsyncResult(asyncResult);
            bool result = interactor.EndXyz(WrappedObject.EndValidateRemoveChild);
            interactor.Dispose();
            return result;
        }

        public IAsyncResult BeginChildRemoved(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor interactor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            interactor.BeginXyzA(WrappedObject.BeginChildRemoved, dtmSystemTag, callback, asyncState);
            return interactor;
        }
        public void EndChildRemoved(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor interactor = CheckAsyncResult(asyncResult);
            interactor.EndXyz(WrappedObject.EndChildRemoved);
            interactor.Dispose();
        }

        public IAsyncResult BeginSetChildrenAddresses(FdtList<DeviceAddressInfo> addressList, SetDeviceAddressMethod setAddressMode, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // This is the only Begin method here that gives the interactor a progress callback
            // instead of null, and it uses BeginXyzPa rather than BeginXyzA so that progress is
            // forwarded along with the addresses and mode.
            IAsyncCallInteractor interactor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            interactor.BeginXyzPa(WrappedObject.BeginSetChildrenAddresses, addressList, setAddressMode, progress, callback, asyncState);
            return interactor;
        }
        public FdtList<DeviceAddressInfo> EndSetChildrenAddresses(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor interactor = CheckAsyncResult(asyncResult);
            // The list returned comes straight from the wrapped EndSetChildrenAddresses.
            FdtList<DeviceAddressInfo> result = interactor.EndXyz(WrappedObject.EndSetChildrenAddresses);
            interactor.Dispose();
            return result;
        }
        /// <summary>
        /// Left empty, so this interactor attaches no handlers to the wrapped object.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }
        /// <summary>
        /// Empty to match AddEventHandlers, so there is nothing to detach.
        /// </summary>
        protected override void RemoveEventHandlers()
        {
        }
    }
    #endregion

}
