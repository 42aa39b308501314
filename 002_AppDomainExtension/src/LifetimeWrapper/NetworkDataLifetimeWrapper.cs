/*
 * Forwards a device's network data to a proxy. Address information and network data information
 * are read by protocol id and written back with setter calls. ActiveProtocols is read and written
 * directly on the proxy, and both change events are subscribed on the proxy. Every call is
 * synchronous, and the wrapper stores nothing.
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
    /// Hands out an object's INetworkData in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class NetworkDataLifetimeWrapper : LifetimeWrapperBase<NetworkDataProxy>, INetworkData
    {
        internal NetworkDataLifetimeWrapper(NetworkDataProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Handlers are stored by the proxy's event, so removal needs the same delegate.
        /// NetworkDataInfoChanged is handled the same way.
        /// </summary>
        public event AddressInfoChangedEventHandler AddressInfoChanged
        {
            add
            {
                Proxy.AddressInfoChanged += value;
            }
            remove
            {
                Proxy.AddressInfoChanged -= value;
            }
        }

        public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged
        {
            add
            {
                Proxy.NetworkDataInfoChanged += value;
            }
            remove
            {
                Proxy.NetworkDataInfoChanged -= value;
            }
        }

        /// <summary>
        /// The list passes in both directions as given, and the wrapper makes no copy of it.
        /// </summary>
        public FdtList<BusCategory> ActiveProtocols
        {
            get
            {
                return Proxy.ActiveProtocols;
            }
            set
            {
                Proxy.ActiveProtocols = value;
            }
        }

        public AddressInfo GetAddressInfo(Guid protocolId)
        {
            // The protocol id selects which address information the proxy returns.
            return Proxy.GetAddressInfo(protocolId);
        }

        public void SetAddressInfo(AddressInfo deviceAddresses)
        {
            // The setter takes a single AddressInfo, unlike the getter, which is keyed by protocol
            // id.
            Proxy.SetAddressInfo(deviceAddresses);
        }

        public NetworkDataInfo GetNetworkDataInfo(Guid protocolId)
        {
            // Network data information is looked up by protocol id, like GetAddressInfo. It is
            // written back through SetNetworkData, which takes a NetworkData rather than the info
            // type.
            return Proxy.GetNetworkDataInfo(protocolId);
        }

        public void SetNetworkData(NetworkData networkData)
        {
            Proxy.SetNetworkData(networkData);
        }
    }
}
