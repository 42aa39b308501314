/*
 * Exposes an ITopology to callers in another application domain by forwarding each call to the
 * wrapped object and converting values at the boundary. Incoming ParameterCarrier arguments are
 * unwrapped with Get, with a null carrier becoming a null argument. Results are wrapped again
 * through ParameterCarrierFactory.Create. Asynchronous operations come in Begin/End pairs. Each
 * Begin method wraps the caller's callback holder, starts the call on the real object, registers
 * the returned IAsyncResult with AddAsyncResult and hands back the resulting carrier. The matching
 * End method passes that carrier to GetAsyncResult to recover the result for the real End call. A
 * DTM returned by EndGetDtm is wrapped in a DtmProxyMarshaller.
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
    /// Offers an object's ITopology across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class TopologyMarshaller : MarshallerBase<ITopology>, ITopologyRemoteable
    {
        /// <summary>
        /// Hands the wrapped topology to the base class; every method below reaches it through
        /// RealObject.
        /// </summary>
        internal TopologyMarshaller(ITopology realObject)
            : base(realObject)
        {
        }

        public ParameterCarrier<ParentTopologyNodes> GetParentNodes()
        {
            var result = RealObject.GetParentNodes();
            return ParameterCarrierFactory.Create(result);
        }

        public ParameterCarrier<ChildTopologyNodes> GetChildNodes(ParameterCarrier<ChannelReference> channelReference)
        {
            // A null channel carrier is forwarded as a null channel reference, so the real
            // topology decides what a missing channel means.
            var result = RealObject.GetChildNodes(channelReference == null ? null : channelReference.Get());
            return ParameterCarrierFactory.Create(result);
        }

        public ParameterCarrier<SiblingTopologyNodes> GetSiblingNodes(SiblingFilter filter)
        {
            var result = RealObject.GetSiblingNodes(filter);
            return ParameterCarrierFactory.Create(result);
        }

        public ParameterCarrier<FdtList<DtmInfo>> GetDtmInfoList()
        {
            var result = RealObject.GetDtmInfoList();
            return ParameterCarrierFactory.Create(result);
        }

        public CalleAsyncResultCarrier BeginGetSupportedTypes(ParameterCarrier<DtmInfo> dtmInfo, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            // The caller's callback holder is wrapped before the call starts, because the real
            // Begin method takes a plain AsyncCallback obtained from this wrapper.
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // A null progress holder becomes a null progress callback. The async state argument is
            // null, so no caller state is passed to the real object.
            var asyncResult = RealObject.BeginGetSupportedTypes(dtmInfo == null ? null : dtmInfo.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            // Every Begin method here keeps the same order: start the call, register the result
            // with AddAsyncResult, then call SetReady on the callback wrapper.
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public ParameterCarrier<FdtList<TypeInfo>> EndGetSupportedTypes(CalleAsyncResultCarrier asyncResult)
        {
            // Recovers the IAsyncResult that BeginGetSupportedTypes registered and hands it to the
            // real End method. The list of type infos is then wrapped for the trip back.
            var result = RealObject.EndGetSupportedTypes(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }

        public ParameterCarrier<FdtList<DeviceIdentInfo>> GetDeviceIdentInfo(Guid typeId, ParameterCarrier<BusCategory> busCategory)
        {
            // The type id crosses as a plain Guid; only the bus category needs unwrapping.
            var result = RealObject.GetDeviceIdentInfo(typeId, busCategory == null ? null : busCategory.Get());
            return ParameterCarrierFactory.Create(result);
        }

        public CalleAsyncResultCarrier BeginAddChild(ParameterCarrier<TypeInfo> dtmTypeInfo, ParameterCarrier<ChannelReference> destinationChannel, Guid dtmSystemTagOfNewPredecessor, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // Both Guid arguments pass as values; only the type info and the destination channel
            // are unwrapped from carriers.
            var asyncResult = RealObject.BeginAddChild(dtmTypeInfo == null ? null : dtmTypeInfo.Get(), destinationChannel == null ? null : destinationChannel.Get(), dtmSystemTagOfNewPredecessor, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public Guid EndAddChild(CalleAsyncResultCarrier asyncResult)
        {
            // The new child's Guid is returned as is, since a Guid needs no carrier.
            return RealObject.EndAddChild(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginRepositionChild(Guid dtmSystemTagOfChildtoReposition, Guid dtmSystemTagOfNewPredecessor, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginRepositionChild(dtmSystemTagOfChildtoReposition, dtmSystemTagOfNewPredecessor, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndRepositionChild(CalleAsyncResultCarrier asyncResult)
        {
            // There is no result to wrap. Any exception from the real End call leaves this method
            // unchanged.
            RealObject.EndRepositionChild(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginRemoveChild(Guid dtmSystemTag, ParameterCarrier<ChannelReference> sourceChannel, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginRemoveChild(dtmSystemTag, sourceChannel == null ? null : sourceChannel.Get(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndRemoveChild(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.EndRemoveChild(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginMoveChild(Guid dtmSystemTag, ParameterCarrier<ChannelReference> sourceChannel, ParameterCarrier<ChannelReference> destinationChannel, Guid dtmSystemTagOfNewPredecessor, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // Source and destination channels are unwrapped separately, and either may arrive as
            // null.
            var asyncResult = RealObject.BeginMoveChild(dtmSystemTag, sourceChannel == null ? null : sourceChannel.Get(), destinationChannel == null ? null : destinationChannel.Get(), dtmSystemTagOfNewPredecessor, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndMoveChild(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.EndMoveChild(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginGetDtm(Guid dtmSystemTag, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginGetDtm(dtmSystemTag, asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public IDtmProxyRemoteable EndGetDtm(CalleAsyncResultCarrier asyncResult)
        {
            var result = RealObject.EndGetDtm(GetAsyncResult(asyncResult, true));
            // Each call wraps the DTM in a new DtmProxyMarshaller, and a null DTM stays null.
            return result == null ? null : new DtmProxyMarshaller(result);
        }
    }
}
