/*
 * Forwards child management calls on a sub topology from another application domain to a wrapped
 * ISubTopology object. Each operation is a Begin/End pair. Begin wraps the caller's callback
 * holder, starts the real asynchronous call, registers its IAsyncResult with the base class and
 * returns a carrier. End uses that carrier to find the result and finish the call. Validation
 * calls end with a bool, the added/repositioned/removed calls end with nothing, and setting child
 * addresses ends with an address list; none of the pairs has a Cancel call.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using AppDomainExtension.Carriers.AbortCallback;
using AppDomainExtension.Carriers.AsyncCallback;
using AppDomainExtension.Carriers.AsyncResult;
using AppDomainExtension.Carriers.CancelEvent;
using AppDomainExtension.Carriers.CloseMeRequest;
using AppDomainExtension.Carriers.FdtProgress;
using AppDomainExtension.Carriers.Parameter;
using AppDomainExtension.Carriers.SubscriptionCallback;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Comparison;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;
using AppDomainExtension.LifetimeWrapper;
using AppDomainExtension.Marshaller;

namespace AppDomainExtension
{
    /// <summary>
    /// Offers an object's ISubTopology across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class SubTopologyMarshaller : MarshallerBase<ISubTopology>, ISubTopologyRemoteable
    {
        internal SubTopologyMarshaller(ISubTopology realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// Device tags are Guids and cross as plain values, so only the TypeInfo needs unwrapping,
        /// and a null carrier becomes a null TypeInfo. This call takes no progress callback.
        /// </summary>
        public CalleAsyncResultCarrier BeginValidateAddChild(ParameterCarrier<TypeInfo> typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginValidateAddChild(typeInfo == null ? null : typeInfo.Get(), dtmSystemTag, dtmSystemTagOfPredecessor, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // Marked ready only after AddAsyncResult has made the carrier, and every Begin method
            // in this class keeps this order.
            asyncCallback.SetReady();
            return carrier;
        }

        public bool EndValidateAddChild(CalleAsyncResultCarrier asyncResult)
        {
            // The bool result from the real object is returned as is, since a value type needs no
            // carrier.
            return RealObject.EndValidateAddChild(GetAsyncResult(asyncResult, true));
        }

        /// <summary>
        /// Takes only the two tags, with no type information and no progress callback.
        /// </summary>
        public CalleAsyncResultCarrier BeginValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginValidateRepositionChild(dtmSystemTag, dtmSystemTagOfPredecessor, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            // Same ordering as the other Begin methods: register first, then mark the holder
            // ready.
            return carrier;
        }

        public bool EndValidateRepositionChild(CalleAsyncResultCarrier asyncResult)
        {
            // Returns the real object's bool directly.
            return RealObject.EndValidateRepositionChild(GetAsyncResult(asyncResult, true));
        }

        /// <summary>
        /// Takes the same arguments as BeginValidateAddChild, but its End returns nothing instead
        /// of a bool.
        /// </summary>
        public CalleAsyncResultCarrier BeginChildAdded(ParameterCarrier<TypeInfo> typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginChildAdded(typeInfo == null ? null : typeInfo.Get(), dtmSystemTag, dtmSystemTagOfPredecessor, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndChildAdded(CalleAsyncResultCarrier asyncResult)
        {
            // Nothing comes back here; any exception raised by the real EndChildAdded propagates
            // to the caller from this call.
            RealObject.EndChildAdded(GetAsyncResult(asyncResult, true));
        }

        /// <summary>
        /// Takes the same arguments as BeginValidateRepositionChild, but EndChildRepositioned
        /// returns nothing.
        /// </summary>
        public CalleAsyncResultCarrier BeginChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginChildRepositioned(dtmSystemTag, dtmSystemTagOfPredecessor, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndChildRepositioned(CalleAsyncResultCarrier asyncResult)
        {
            // Finishes the real call only; any exception from it propagates to the caller.
            RealObject.EndChildRepositioned(GetAsyncResult(asyncResult, true));
        }

        /// <summary>
        /// Takes a single tag, with no predecessor tag and no type information.
        /// </summary>
        public CalleAsyncResultCarrier BeginValidateRemoveChild(Guid dtmSystemTag, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginValidateRemoveChild(dtmSystemTag, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public bool EndValidateRemoveChild(CalleAsyncResultCarrier asyncResult)
        {
            // The bool from the real object is returned without a carrier.
            return RealObject.EndValidateRemoveChild(GetAsyncResult(asyncResult, true));
        }

        /// <summary>
        /// Takes the same single tag as BeginValidateRemoveChild, but its End returns nothing.
        /// </summary>
        public CalleAsyncResultCarrier BeginChildRemoved(Guid dtmSystemTag, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginChildRemoved(dtmSystemTag, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndChildRemoved(CalleAsyncResultCarrier asyncResult)
        {
            // Finishes the real call only; any exception from it propagates to the caller.
            RealObject.EndChildRemoved(GetAsyncResult(asyncResult, true));
        }

        /// <summary>
        /// This is the only call in this class with a progress callback. A null address list
        /// carrier or null progress holder becomes null, and the mode value passes through
        /// unchanged.
        /// </summary>
        public CalleAsyncResultCarrier BeginSetChildrenAddresses(ParameterCarrier<FdtList<DeviceAddressInfo>> addressList, SetDeviceAddressMethod setAddressMode, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginSetChildrenAddresses(addressList == null ? null : addressList.Get(), setAddressMode, progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public ParameterCarrier<FdtList<DeviceAddressInfo>> EndSetChildrenAddresses(CalleAsyncResultCarrier asyncResult)
        {
            // Comes back as a list in a new carrier, unlike the bool or empty results of the other
            // End methods.
            var result = RealObject.EndSetChildrenAddresses(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }
    }
}
