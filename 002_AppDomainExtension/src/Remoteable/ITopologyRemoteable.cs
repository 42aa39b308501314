/*
 * Declares what a topology offers across an application domain boundary. Synchronous getters
 * return the parent, child and sibling nodes, the DTM info list and the device identification.
 * Asynchronous Begin/End pairs find the supported types, add, reposition, remove and move
 * children, and obtain a DTM by its system tag. Each End takes the carrier its Begin returned, and
 * only the supported-types query reports progress.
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

namespace AppDomainExtension
{
    /// <summary>
    /// What the marshaller of an object's ITopology offers across the application domain boundary.
    /// </summary>
    internal interface ITopologyRemoteable
    {
        void Disconnect();

        ParameterCarrier<ParentTopologyNodes> GetParentNodes();

        /// <summary>
        /// The channel whose children are listed is given as a carrier-wrapped ChannelReference.
        /// </summary>
        ParameterCarrier<ChildTopologyNodes> GetChildNodes(ParameterCarrier<ChannelReference> channelReference);

        /// <summary>
        /// The SiblingFilter is passed as is, not wrapped in a carrier.
        /// </summary>
        ParameterCarrier<SiblingTopologyNodes> GetSiblingNodes(SiblingFilter filter);

        ParameterCarrier<FdtList<DtmInfo>> GetDtmInfoList();

        CalleAsyncResultCarrier BeginGetSupportedTypes(ParameterCarrier<DtmInfo> dtmInfo, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback);

        ParameterCarrier<FdtList<TypeInfo>> EndGetSupportedTypes(CalleAsyncResultCarrier asyncResult);

        /// <summary>
        /// Identification is looked up by a type Guid together with a carrier-wrapped BusCategory.
        /// </summary>
        ParameterCarrier<FdtList<DeviceIdentInfo>> GetDeviceIdentInfo(Guid typeId, ParameterCarrier<BusCategory> busCategory);

        /// <summary>
        /// The new child goes to destinationChannel after the predecessor named by its system tag.
        /// EndAddChild returns a Guid for the added child.
        /// </summary>
        CalleAsyncResultCarrier BeginAddChild(ParameterCarrier<TypeInfo> dtmTypeInfo, ParameterCarrier<ChannelReference> destinationChannel, Guid dtmSystemTagOfNewPredecessor, CallerAsyncCallbackHolder callback);

        Guid EndAddChild(CalleAsyncResultCarrier asyncResult);

        CalleAsyncResultCarrier BeginRepositionChild(Guid dtmSystemTagOfChildtoReposition, Guid dtmSystemTagOfNewPredecessor, CallerAsyncCallbackHolder callback);

        void EndRepositionChild(CalleAsyncResultCarrier asyncResult);

        CalleAsyncResultCarrier BeginRemoveChild(Guid dtmSystemTag, ParameterCarrier<ChannelReference> sourceChannel, CallerAsyncCallbackHolder callback);

        void EndRemoveChild(CalleAsyncResultCarrier asyncResult);

        /// <summary>
        /// A move names both source and destination channels plus the new predecessor. Removal
        /// names only the source, and reposition names neither channel.
        /// </summary>
        CalleAsyncResultCarrier BeginMoveChild(Guid dtmSystemTag, ParameterCarrier<ChannelReference> sourceChannel, ParameterCarrier<ChannelReference> destinationChannel, Guid dtmSystemTagOfNewPredecessor, CallerAsyncCallbackHolder callback);

        void EndMoveChild(CalleAsyncResultCarrier asyncResult);

        CalleAsyncResultCarrier BeginGetDtm(Guid dtmSystemTag, CallerAsyncCallbackHolder callback);

        /// <summary>
        /// Returns an IDtmProxyRemoteable rather than a carrier, so the caller gets an interface to
        /// work with across the boundary, not a serialized copy.
        /// </summary>
        IDtmProxyRemoteable EndGetDtm(CalleAsyncResultCarrier asyncResult);
    }
}
