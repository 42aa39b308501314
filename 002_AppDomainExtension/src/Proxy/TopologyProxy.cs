/*
 * Forwards topology queries and changes from this application domain to a marshaller in another.
 * Synchronous queries pass reference-type arguments as parameter carriers and unwrap the returned
 * carrier, giving null when the marshaller returns null. Asynchronous operations follow a
 * Begin/End pattern: Begin wraps the completion callback and any progress in holders and returns a
 * caller-side carrier around the marshaller's async result, and End must be given that carrier
 * back. Guids and the sibling filter cross as they are, and a DTM returned by EndGetDtm is wrapped
 * in another proxy.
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
using AppDomainExtension.Proxy;

namespace AppDomainExtension
{
    /// <summary>
    /// Stands for an object's ITopology in another application domain and calls it through its marshaller.
    /// </summary>
    internal class TopologyProxy : ProxyBase, ITopology
    {
        /// <summary>
        /// Every topology call of this proxy goes through the marshaller given here.
        /// </summary>
        internal TopologyProxy(ITopologyRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal ITopologyRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            // A remoting failure or an unloaded domain is ignored, so Disconnect can be called
            // after the other domain is gone.
            try
            {
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        public ParentTopologyNodes GetParentNodes()
        {
            // Same unwrap rule as each query here: a null carrier becomes null, otherwise Get
            // returns the value.
            var result = WrappedMarshaller.GetParentNodes();
            return result == null ? null : result.Get();
        }

        public ChildTopologyNodes GetChildNodes(ChannelReference channelReference)
        {
            // The channel reference crosses wrapped in a parameter carrier.
            var result = WrappedMarshaller.GetChildNodes(ParameterCarrierFactory.Create(channelReference));
            return result == null ? null : result.Get();
        }

        public SiblingTopologyNodes GetSiblingNodes(SiblingFilter filter)
        {
            // The filter is handed to the marshaller as it is, without a parameter carrier.
            var result = WrappedMarshaller.GetSiblingNodes(filter);
            return result == null ? null : result.Get();
        }

        public FdtList<DtmInfo> GetDtmInfoList()
        {
            var result = WrappedMarshaller.GetDtmInfoList();
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginGetSupportedTypes(DtmInfo dtmInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A null callback is replaced by an empty delegate, so the holder never wraps null.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // A null progress crosses as null; a present one is held together with asyncState.
            var calleeAsyncResult = WrappedMarshaller.BeginGetSupportedTypes(ParameterCarrierFactory.Create(dtmInfo), progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            // The caller-side carrier keeps asyncState and the marshaller's result; the callback
            // holder gets it only on the next line, since it wraps what Begin returned.
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            // Throws InvalidCastException unless given the carrier that BeginGetSupportedTypes
            // returned.
            var result = WrappedMarshaller.EndGetSupportedTypes(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            return result == null ? null : result.Get();
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            // The type Guid crosses as it is; the bus category crosses in a parameter carrier.
            var result = WrappedMarshaller.GetDeviceIdentInfo(typeId, ParameterCarrierFactory.Create(busCategory));
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginAddChild(TypeInfo dtmTypeInfo, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // No progress callback is taken here; both reference arguments are wrapped, and the
            // predecessor Guid crosses as it is.
            var calleeAsyncResult = WrappedMarshaller.BeginAddChild(ParameterCarrierFactory.Create(dtmTypeInfo), ParameterCarrierFactory.Create(destinationChannel), dtmSystemTagOfNewPredecessor, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public Guid EndAddChild(IAsyncResult asyncResult)
        {
            // The new child's Guid comes back directly, with no carrier to unwrap or null to
            // check, since a Guid is a value type.
            return WrappedMarshaller.EndAddChild(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginRepositionChild(Guid dtmSystemTagOfChildtoReposition, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Only Guids and the callback holder cross, so nothing needs a parameter carrier.
            var calleeAsyncResult = WrappedMarshaller.BeginRepositionChild(dtmSystemTagOfChildtoReposition, dtmSystemTagOfNewPredecessor, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndRepositionChild(IAsyncResult asyncResult)
        {
            // There is no result; anything the marshaller's End call throws reaches the caller,
            // since nothing here catches it.
            WrappedMarshaller.EndRepositionChild(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginRemoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginRemoveChild(dtmSystemTag, ParameterCarrierFactory.Create(sourceChannel), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndRemoveChild(IAsyncResult asyncResult)
        {
            WrappedMarshaller.EndRemoveChild(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginMoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Source and destination channels are wrapped separately; the child and predecessor
            // Guids cross as they are.
            var calleeAsyncResult = WrappedMarshaller.BeginMoveChild(dtmSystemTag, ParameterCarrierFactory.Create(sourceChannel), ParameterCarrierFactory.Create(destinationChannel), dtmSystemTagOfNewPredecessor, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndMoveChild(IAsyncResult asyncResult)
        {
            WrappedMarshaller.EndMoveChild(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginGetDtm(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Only the system tag crosses, and there is no progress callback.
            var calleeAsyncResult = WrappedMarshaller.BeginGetDtm(dtmSystemTag, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public IDtmProxy EndGetDtm(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndGetDtm(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            // A returned DTM is wrapped in a DtmProxyProxy built on the returned value; null stays
            // null.
            return result == null ? null : new DtmProxyProxy(result);
        }
    }
}
