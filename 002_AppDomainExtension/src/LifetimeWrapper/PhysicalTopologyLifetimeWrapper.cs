/*
 * Exposes IPhysicalTopology by passing every call to the proxy that LifetimeWrapperBase holds.
 * Adding, moving and removing a connection, and listing a device's connections, each run as a
 * Begin call returning an IAsyncResult that the caller later gives to the matching End. No
 * operation here offers a cancel, and the wrapper keeps no state and checks neither arguments nor
 * the order of calls.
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
    /// Hands out an object's IPhysicalTopology in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class PhysicalTopologyLifetimeWrapper : LifetimeWrapperBase<PhysicalTopologyProxy>, IPhysicalTopology
    {
        internal PhysicalTopologyLifetimeWrapper(PhysicalTopologyProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Passes the connection object and the callback through unchanged; any null check is left
        /// to the proxy.
        /// </summary>
        public IAsyncResult BeginAddConnection(Connection newConnection, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginAddConnection(newConnection, callback, asyncState);
        }

        public void EndAddConnection(IAsyncResult asyncResult)
        {
            Proxy.EndAddConnection(asyncResult);
        }

        /// <summary>
        /// Both the old and new connection go to the proxy in the order received; swapping them
        /// would ask the proxy for the reverse move.
        /// </summary>
        public IAsyncResult BeginMoveConnection(Connection oldConnection, Connection newConnection, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginMoveConnection(oldConnection, newConnection, callback, asyncState);
        }

        public void EndMoveConnection(IAsyncResult asyncResult)
        {
            Proxy.EndMoveConnection(asyncResult);
        }

        public IAsyncResult BeginRemoveConnection(Connection oldConnection, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginRemoveConnection(oldConnection, callback, asyncState);
        }

        public void EndRemoveConnection(IAsyncResult asyncResult)
        {
            Proxy.EndRemoveConnection(asyncResult);
        }

        /// <summary>
        /// The device node selects whose connections are listed; the list itself arrives through
        /// EndGetConnections.
        /// </summary>
        public IAsyncResult BeginGetConnections(TopologyNode device, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginGetConnections(device, callback, asyncState);
        }

        public FdtList<Connection> EndGetConnections(IAsyncResult asyncResult)
        {
            // Returns the proxy's FdtList as is, so the caller sees the same list object the proxy
            // returns.
            return Proxy.EndGetConnections(asyncResult);
        }
    }
}
