using Fdt;
using Fdt.Dtm.Network;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;
using System;
using System.Linq;
using BusCategory = Fdt.BusCategory;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Proxies
{
    /// <summary>
    /// Allows the host to wrap your host instance of INetworkData and server it to the DTM
    /// Instance of this class translates FDT 3.x calls of INetworkData to corresponding FDT 2.0 calls
    /// as defined by FDT 2.0 API.
    /// </summary>
    internal class NetworkDataProxy : INetworkData
    {
        /// <summary>
        /// The native instance is resolved straight away, so construction throws
        /// FdtInvalidStateException if the container, its Dtm or its NetworkData is missing.
        /// </summary>
        public NetworkDataProxy(IDtmContainerFdt2 nativeInstance)
        {
            parent = nativeInstance;
            native = GetNativeInstance();
            // Native events are subscribed for the lifetime of this proxy. ParentProxyDisposed
            // must be called to unsubscribe, otherwise the native object keeps this proxy alive.
            RegisterForInteropEvents(true);
        }

        #region INetworkData Members
        /// <see cref="INetworkData.AddressInfoChanged"/>.
        public event AddressInfoChangedEventHandler AddressInfoChanged;

        /// <see cref="INetworkData.NetworkDataInfoChanged"/>.
        public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;

        /// <see cref="INetworkData.GetAddressInfo"/>.
        public AddressInfo GetAddressInfo(Guid protocolId)
        {
            return native.GetAddressInfo(protocolId);
        }

        /// <see cref="INetworkData.SetAddressInfo"/>.
        public void SetAddressInfo(AddressInfo addressInfo)
        {
            // addressInfo can be modified in place before forwarding, and the caller's
            // DeviceAddress object is changed with it.
            EnsureFdt2AddressInfoDoesNotOverrideEntireNetworkData(native, ref addressInfo);
            native.SetAddressInfo(addressInfo);
        }

        /// <see cref="INetworkData.NetworkDataInfo"/>.
        public NetworkDataInfo GetNetworkDataInfo(Guid protocolId)
        {
            return native.GetNetworkDataInfo(protocolId);
        }

        /// <see cref="INetworkData.SetNetworkData"/>.
        public void SetNetworkData(NetworkData networkData)
        {
            native.SetNetworkData(networkData);
        }

        /// <summary>
        /// Gets or sets the active protocol IDs.
        /// See also <see cref="INetworkData.ActiveProtocols"/>.
        /// </summary>
        /// <remarks>
        /// The returned FDT2 UID type is returned in a callout as FDT2 UID types are internal only.
        /// </remarks>
        public FdtList<BusCategory> ActiveProtocols
        {
            get
            {
                // parent must implement IDtmActiveProtocolsService, otherwise the cast throws. A
                // null protocol list is returned as null rather than as an empty list.
                var protocolIds = ((IDtmActiveProtocolsService)parent).ActiveProtocols;
                return (protocolIds != null) ? protocolIds.ToBusCategoryList() : null;
            }
            set
            {
                var activeProtocols = ((IDtmActiveProtocolsService)parent);
                // A null value is passed to the extension method ToBusProtocolCollection without a
                // check.
                activeProtocols.SetActiveProtocolsToDtm(value.ToBusProtocolCollection());
            }
        }
        #endregion INetworkData Members

        internal void ParentProxyDisposed()
        {
            // Only parent is cleared. native stays referenced, so getter and setter calls still
            // reach it after disposal.
            RegisterForInteropEvents(false);
            this.parent = null;
        }

        private INetworkData GetNativeInstance()
        {
            if (parent == null || parent.Dtm == null || parent.Dtm.NetworkData == null)
            {
                throw new FdtInvalidStateException("Can't get network data.");
            }
            return this.parent.Dtm.NetworkData;
        }

        /// <summary>
        /// Registers or unregisters our event delegates.
        /// </summary>
        /// <param name="doRegister">If true, registers events. If false, unregisters events.</param>
        private void RegisterForInteropEvents(bool doRegister)
        {
            if (this.native == null)
            {
                return;
            }

            if (doRegister)
            {
                this.native.AddressInfoChanged += NativeAddressInfoChangedEventHandler;
                this.native.NetworkDataInfoChanged += NativeNetworkDataInfoChangedEventHandler;
            }
            else
            {
                this.native.AddressInfoChanged -= NativeAddressInfoChangedEventHandler;
                this.native.NetworkDataInfoChanged -= NativeNetworkDataInfoChangedEventHandler;
            }
        }

        /// <summary>
        /// Calls AddressInfoChanged.
        /// </summary>
        private void CallAddressInfoChanged(Guid protocolId, Guid ownerProtocol, FdtList<IdReference> affectedAddressInfoset)
        {
            // The handler is copied first so that a subscriber removed on another thread cannot
            // cause a null invocation between the check and the call.
            var localCopyOfHandler = AddressInfoChanged;

            if (localCopyOfHandler != null)
            {
                localCopyOfHandler(protocolId, ownerProtocol, affectedAddressInfoset);
            }
        }

        /// <summary>
        /// Calls NetworkDataInfoChanged.
        /// </summary>
        private void CallNetworkDataInfoChanged(Guid protocolId, Guid ownerProtocol, FdtList<IdReference> affectedNetworkDataInfoset)
        {
            var localCopyOfHandler = NetworkDataInfoChanged;

            if (localCopyOfHandler != null)
            {
                localCopyOfHandler(protocolId, ownerProtocol, affectedNetworkDataInfoset);
            }
        }

        /// <summary>
        /// Helper method: if the received AddressInfo (as from Container toward FDT2 DTM) contains only
        /// one item with the FDT2 address ID, search the FDT2 native network data for the ID of the
        /// first network data entry and use it for that item.
        ///
        /// This can cause issues if there are multiple addresses, or if there are multiple SetAddressInfo calls,
        /// especially with differing addresses - but since this exception has been created just for FDT 2.x Identification
        /// (ambiguously this is the only usage), it is okay.
        /// </summary>
        /// <param name="native_data"></param>
        /// <param name="addressInfo"></param>
        private static void EnsureFdt2AddressInfoDoesNotOverrideEntireNetworkData(INetworkData native_data, ref AddressInfo addressInfo)
        {
            // The remap applies only to a single device address whose Id is 0. For example, one
            // address with Id 0 takes the Id of the first NetworkData item, while two addresses,
            // or an address with Id 5, are left unchanged.
            if (native_data == null)
                return;
            if (addressInfo?.DeviceAddresses == null || addressInfo.DeviceAddresses.Count == 0)
                return;

            FdtList<DeviceAddress> deviceAddresses = addressInfo.DeviceAddresses;

            if (deviceAddresses.Count > 1)
                return;
            if (deviceAddresses[0].Id != 0)
                return;

            // Network data is queried for the same protocol as the address. When there is no info
            // or no items, the address is left as it is.
            FdtList<NetworkDataItem> readNdi = native_data.GetNetworkDataInfo(addressInfo.ProtocolId)?.NetworkDataItems;
            if (readNdi == null || readNdi.Count == 0)
                return;

            // assures first Network data item is Fdt2 UID (FDT3+ would not do that)
            var firstyNwDataItem = readNdi.FirstOrDefault(nw_item => nw_item is NetworkData);
            if (firstyNwDataItem is NetworkData firstNwUID)
            {
                var Fdt2UID = firstNwUID.Id;
                deviceAddresses[0].Id = Fdt2UID;
            }
        }

        /// <summary>
        /// Forwards network data changes of the native instance
        /// </summary>
        private void NativeNetworkDataInfoChangedEventHandler(Guid protocolId, Guid ownerProtocol, FdtList<IdReference> affectedNetworkDataInfoset)
        {
            CallNetworkDataInfoChanged(protocolId, ownerProtocol, affectedNetworkDataInfoset);
        }

        /// <summary>
        /// Forwards address changes of the native instance
        /// </summary>
        private void NativeAddressInfoChangedEventHandler(Guid protocolId, Guid ownerProtocol, FdtList<IdReference> affectedAddresses)
        {
            CallAddressInfoChanged(protocolId, ownerProtocol, affectedAddresses);
        }

        private INetworkData native;
        private IDtmContainerFdt2 parent;
    }
}
