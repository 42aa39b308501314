/*
 * Declares what a sub-topology offers across an application domain boundary. Each child change
 * comes as a validation call that returns a bool and a notification call that returns nothing:
 * add, reposition and remove. There is also one operation that sets the addresses of the children.
 * Every operation is an asynchronous Begin/End pair, and each End takes the carrier its Begin
 * returned.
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
    /// What the marshaller of an object's ISubTopology offers across the application domain boundary.
    /// </summary>
    internal interface ISubTopologyRemoteable
    {
        void Disconnect();

        /// <summary>
        /// A child is placed by naming its predecessor's system tag. The type of the new child is
        /// passed as a carrier-wrapped TypeInfo, and the answer is read through
        /// EndValidateAddChild.
        /// </summary>
        CalleAsyncResultCarrier BeginValidateAddChild(ParameterCarrier<TypeInfo> typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, CallerAsyncCallbackHolder callback);

        bool EndValidateAddChild(CalleAsyncResultCarrier asyncResult);

        CalleAsyncResultCarrier BeginValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, CallerAsyncCallbackHolder callback);

        bool EndValidateRepositionChild(CalleAsyncResultCarrier asyncResult);

        /// <summary>
        /// Takes the same arguments as BeginValidateAddChild, but its End returns nothing. It
        /// reports an addition instead of asking about one.
        /// </summary>
        CalleAsyncResultCarrier BeginChildAdded(ParameterCarrier<TypeInfo> typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, CallerAsyncCallbackHolder callback);

        void EndChildAdded(CalleAsyncResultCarrier asyncResult);

        CalleAsyncResultCarrier BeginChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, CallerAsyncCallbackHolder callback);

        void EndChildRepositioned(CalleAsyncResultCarrier asyncResult);

        /// <summary>
        /// Removal needs only the child's system tag, with no predecessor.
        /// </summary>
        CalleAsyncResultCarrier BeginValidateRemoveChild(Guid dtmSystemTag, CallerAsyncCallbackHolder callback);

        bool EndValidateRemoveChild(CalleAsyncResultCarrier asyncResult);

        CalleAsyncResultCarrier BeginChildRemoved(Guid dtmSystemTag, CallerAsyncCallbackHolder callback);

        void EndChildRemoved(CalleAsyncResultCarrier asyncResult);

        /// <summary>
        /// setAddressMode selects how the address list is applied. This is the only pair here that
        /// takes a progress holder.
        /// </summary>
        CalleAsyncResultCarrier BeginSetChildrenAddresses(ParameterCarrier<FdtList<DeviceAddressInfo>> addressList, SetDeviceAddressMethod setAddressMode, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback);

        /// <summary>
        /// Returns a DeviceAddressInfo list, the same carrier-wrapped type that was sent in.
        /// </summary>
        ParameterCarrier<FdtList<DeviceAddressInfo>> EndSetChildrenAddresses(CalleAsyncResultCarrier asyncResult);
    }
}
