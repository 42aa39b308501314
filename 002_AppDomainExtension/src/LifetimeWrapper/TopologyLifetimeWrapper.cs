/*
 * Presents ITopology on the caller's side of an application domain boundary by forwarding each
 * call to the TopologyProxy held by the base class. Queries for parent, child and sibling nodes,
 * DTM info and device identity return the proxy's result as is. Each asynchronous operation is a
 * Begin/End pair whose IAsyncResult travels from the proxy's Begin method back into its End
 * method. EndGetDtm is the only method that changes a result: it wraps the returned DTM proxy in a
 * DtmProxyLifetimeWrapper, so the caller gets a wrapper of that kind rather than the bare proxy
 * object.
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

namespace AppDomainExtension.LifetimeWrapper
{
    /// <summary>
    /// Hands out an object's ITopology in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class TopologyLifetimeWrapper : LifetimeWrapperBase<TopologyProxy>, ITopology
    {
        /// <summary>
        /// The proxy goes to the base class, which exposes it as Proxy for every method below.
        /// </summary>
        internal TopologyLifetimeWrapper(TopologyProxy proxy)
            : base(proxy)
        {
        }

        public ParentTopologyNodes GetParentNodes()
        {
            // The synchronous node queries return the proxy's collection objects directly, without
            // any conversion.
            return Proxy.GetParentNodes();
        }

        public ChildTopologyNodes GetChildNodes(ChannelReference channelReference)
        {
            return Proxy.GetChildNodes(channelReference);
        }

        public SiblingTopologyNodes GetSiblingNodes(SiblingFilter filter)
        {
            return Proxy.GetSiblingNodes(filter);
        }

        public FdtList<DtmInfo> GetDtmInfoList()
        {
            return Proxy.GetDtmInfoList();
        }

        public IAsyncResult BeginGetSupportedTypes(DtmInfo dtmInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // Starts the supported-types lookup for the given DTM info. The IAsyncResult returned
            // must later be given to EndGetSupportedTypes on this wrapper.
            return Proxy.BeginGetSupportedTypes(dtmInfo, progress, callback, asyncState);
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return Proxy.EndGetSupportedTypes(asyncResult);
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            return Proxy.GetDeviceIdentInfo(typeId, busCategory);
        }

        public IAsyncResult BeginAddChild(TypeInfo dtmTypeInfo, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            // The destination channel and the tag of the new predecessor place the child. The
            // matching EndAddChild returns the Guid that the proxy reports for it.
            return Proxy.BeginAddChild(dtmTypeInfo, destinationChannel, dtmSystemTagOfNewPredecessor, callback, asyncState);
        }

        public Guid EndAddChild(IAsyncResult asyncResult)
        {
            return Proxy.EndAddChild(asyncResult);
        }

        public IAsyncResult BeginRepositionChild(Guid dtmSystemTagOfChildtoReposition, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            // Repositioning moves a child relative to a new predecessor. It needs only the two
            // tags, no channel.
            return Proxy.BeginRepositionChild(dtmSystemTagOfChildtoReposition, dtmSystemTagOfNewPredecessor, callback, asyncState);
        }

        public void EndRepositionChild(IAsyncResult asyncResult)
        {
            Proxy.EndRepositionChild(asyncResult);
        }

        public IAsyncResult BeginRemoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, AsyncCallback callback, object asyncState)
        {
            // Removal names the child by its tag together with the channel it currently sits on.
            return Proxy.BeginRemoveChild(dtmSystemTag, sourceChannel, callback, asyncState);
        }

        public void EndRemoveChild(IAsyncResult asyncResult)
        {
            Proxy.EndRemoveChild(asyncResult);
        }

        public IAsyncResult BeginMoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            // A move names both the source and the destination channel, plus the new predecessor,
            // in one operation.
            return Proxy.BeginMoveChild(dtmSystemTag, sourceChannel, destinationChannel, dtmSystemTagOfNewPredecessor, callback, asyncState);
        }

        public void EndMoveChild(IAsyncResult asyncResult)
        {
            Proxy.EndMoveChild(asyncResult);
        }

        public IAsyncResult BeginGetDtm(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            // Only the tag identifies the DTM to fetch. The result arrives through EndGetDtm.
            return Proxy.BeginGetDtm(dtmSystemTag, callback, asyncState);
        }

        public IDtmProxy EndGetDtm(IAsyncResult asyncResult)
        {
            // The proxy's result is typed as IDtmProxy and is converted before it leaves this
            // wrapper.
            var result = Proxy.EndGetDtm(asyncResult);
            // A null result stays null. Any other result must be a DtmProxyProxy, or the cast
            // throws InvalidCastException. A new DtmProxyLifetimeWrapper is created on every call,
            // so two calls give two wrapper objects.
            return result == null ? null : new DtmProxyLifetimeWrapper((DtmProxyProxy)result);
        }
    }
}
