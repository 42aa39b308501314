/*
 * Exposes the asynchronous connection editing and lookup of an object's physical topology to
 * another domain. Each Begin unwraps its Connection or TopologyNode carriers, with a null carrier
 * passed as null, starts the real call with a wrapped callback, and records the IAsyncResult under
 * a new id in the table shared by all marshallers. The matching End resolves and removes that id
 * before calling the real End. None of these operations has a Cancel method, so a started call
 * leaves the table only through its End.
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
    /// Offers an object's IPhysicalTopology across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class PhysicalTopologyMarshaller : MarshallerBase<IPhysicalTopology>, IPhysicalTopologyRemoteable
    {
        internal PhysicalTopologyMarshaller(IPhysicalTopology realObject)
            : base(realObject)
        {
        }

        public CalleAsyncResultCarrier BeginAddConnection(ParameterCarrier<Connection> newConnection, CallerAsyncCallbackHolder callback)
        {
            // The caller's callback holder is wrapped so that the real object can call it across
            // the domain boundary through GetAsyncCallback.
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginAddConnection(newConnection == null ? null : newConnection.Get(), asyncCallback.GetAsyncCallback(), null);
            // Recording precedes SetReady, so the carrier's id is in the shared table before the
            // holder is marked ready.
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndAddConnection(CalleAsyncResultCarrier asyncResult)
        {
            // Any marshaller of the same object in this domain can end the call, because the
            // lookup goes to the shared table and not to this instance.
            RealObject.EndAddConnection(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginMoveConnection(ParameterCarrier<Connection> oldConnection, ParameterCarrier<Connection> newConnection, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // The old and new connections are unwrapped separately, so either one may arrive as
            // null.
            var asyncResult = RealObject.BeginMoveConnection(oldConnection == null ? null : oldConnection.Get(), newConnection == null ? null : newConnection.Get(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndMoveConnection(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.EndMoveConnection(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginRemoveConnection(ParameterCarrier<Connection> oldConnection, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginRemoveConnection(oldConnection == null ? null : oldConnection.Get(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndRemoveConnection(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.EndRemoveConnection(GetAsyncResult(asyncResult, true));
        }

        /// <summary>
        /// The node whose connections are wanted is unwrapped from its carrier, and a null carrier
        /// becomes a null device argument.
        /// </summary>
        public CalleAsyncResultCarrier BeginGetConnections(ParameterCarrier<TopologyNode> device, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginGetConnections(device == null ? null : device.Get(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public ParameterCarrier<FdtList<Connection>> EndGetConnections(CalleAsyncResultCarrier asyncResult)
        {
            // The result is removed from the table before the list is returned, so a second End
            // with the same carrier throws ArgumentException.
            var result = RealObject.EndGetConnections(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }
    }
}
