using Fdt;
using Fdt.Dtm.Network;
using MelmeNix.Runtime.Utilities.Fdt3;
using System;
using System.Linq;

namespace MelmeNix.DtmRuntime.Fdt3.Frame
{
    /// <summary>
    /// Forwards network data calls to the DTM and re-raises its address and network data change
    /// events, so clients subscribe here rather than on the DTM object itself.
    /// </summary>
    internal class NetworkDataProxy : INetworkData
    {
        private readonly INetworkData m_RealInterface;
        private IDtmContainerFdt3 m_GeneralDTM;
        #region IDtmNetworkData Members

        public event AddressInfoChangedEventHandler AddressInfoChanged;
        public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;

        /// <summary>
        /// Throws FdtInvalidStateException if the DTM has no network data interface at this moment.
        /// </summary>
        public NetworkDataProxy(IDtmContainerFdt3 _generalDTM)
        {
            m_GeneralDTM = _generalDTM;
            // hook to real DTM Interface
            m_RealInterface = GetRealDtmNetworkDataInterface();
            HookDtm(true);
        }

        public FdtList<BusCategory> ActiveProtocols
        {
            get
            {
                var protocols = m_GeneralDTM.ActiveProtocols;
                return protocols is null
                    ? null
                    : protocols.ToBusCategoryList(BusCategory.CategoryType.FieldBusOrManufacturerSpecific);
            }
            // A null value is passed on to the conversion unchecked.
            set => m_GeneralDTM.SetActiveProtocolsToDtm(value.ToBusProtocolCollection());
        }

        public AddressInfo GetAddressInfo(Guid protocolId) => m_RealInterface.GetAddressInfo(protocolId);

        public void SetAddressInfo(AddressInfo addressInfo)
        {
            // A single device address with id zero is given an id from the network data before the
            // call is forwarded.
            ModifyAddressInfo(m_RealInterface, ref addressInfo);
            m_RealInterface.SetAddressInfo(addressInfo);
        }

        public NetworkDataInfo GetNetworkDataInfo(Guid protocolId) => m_RealInterface.GetNetworkDataInfo(protocolId);

        public void SetNetworkData(NetworkData networkData) => m_RealInterface.SetNetworkData(networkData);
        #endregion

        /// <summary>
        /// called from Fdt3FrameDtmProxy Dispose
        /// </summary>
        internal void ParentProxyDisposed()
        {
            // Unhooking must happen before the container reference is dropped, or the DTM events
            // would keep this object alive and keep calling it.
            HookDtm(false);
            // clear GeneralDtm reference -> so this object can be destructed
            m_GeneralDTM = null;
        }

        /// <summary>
        /// get real DTM interface
        /// </summary>
        /// <returns></returns>
        private INetworkData GetRealDtmNetworkDataInterface()
        {
            INetworkData retval = m_GeneralDTM?.Dtm?.NetworkData ?? throw new Fdt.FdtInvalidStateException("Dtm interface of IDtm3 DataAccessDtmData not available (DTM worker object busy?!)");

            return retval;
        }


        /// <summary>
        /// Hook / unhook to / from real DTM Interface Events
        /// </summary>
        private void HookDtm(bool connect)
        {
            // Guard only; the constructor either sets this or throws.
            if (m_RealInterface is null)
            {
                return;
            }

            if (connect)
            {
                m_RealInterface.AddressInfoChanged += Dtm_AddressInfoChanged;
                m_RealInterface.NetworkDataInfoChanged += Dtm_NetworkDataInfoChanged;
            }
            else
            {
                m_RealInterface.AddressInfoChanged -= Dtm_AddressInfoChanged;
                m_RealInterface.NetworkDataInfoChanged -= Dtm_NetworkDataInfoChanged;
            }
        }

        #region Forward events from DTM to client
        private void OnAddressedDeviceChanged(Guid protocol, Guid dtm, FdtList<IdReference> references)
        {
            // Copied to a local so a subscriber leaving between the null check and the call cannot
            // cause a null reference exception.
            AddressInfoChangedEventHandler handler = AddressInfoChanged;
            handler?.Invoke(protocol, dtm, references);
        }

        private void OnNetworkDataInfoChanged(Guid protocol, Guid dtm, FdtList<IdReference> references)
        {
            NetworkDataInfoChangedEventHandler handler = NetworkDataInfoChanged;
            handler?.Invoke(protocol, dtm, references);
        }

        /// <summary>
        /// modify AddressInfo if necessary, e.g. to workaround Config Stick problem with 'Device Address' network data
        /// </summary>
        /// <param name="_networkData"></param>
        /// <param name="addressInfo">address info object to modify</param>
        private static void ModifyAddressInfo(INetworkData _networkData, ref AddressInfo addressInfo)
        {
            // sanity check
            if (_networkData == null)
            {
                return;
            }

            if (addressInfo?.DeviceAddresses == null || addressInfo.DeviceAddresses.Count == 0)
            {
                return;
            }

            // Some DTMs to not provide a NA for their address structs. In this cases we have no choice but to try and guess 
            // from their NetworkData. This usually a single NetworkData having a equal name to the Dtm and 
            // the same structure as the NetworkData we tried to instantiate from using each TID, thus our only way of getting 
            // to the NA is the NetworkData. 
            FdtList<DeviceAddress> deviceAddresses = addressInfo.DeviceAddresses;
            // Only the single-address case is guessed; with several addresses there is no way to
            // tell which network data item belongs to which.
            if (deviceAddresses.Count > 1)
            {
                return;
            }

            // Zero is treated as "no id set"; any other id is left as is.
            if (deviceAddresses[0].Id != 0)
            {
                return;
            }

            FdtList<NetworkDataItem> networkDataList = _networkData.GetNetworkDataInfo(addressInfo.ProtocolId)?.NetworkDataItems;
            if (networkDataList == null || networkDataList.Count == 0)
            {
                return;
            }

            // Takes the first item that is a NetworkData, ignoring any other kinds of item.
            if (!(networkDataList.FirstOrDefault(_i => _i is NetworkData) is NetworkData networkData))
            {
                return;
            }

            // For example, if the first NetworkData item has id 7, the address goes out with id 7
            // instead of 0; the object is changed in place, so the caller's instance changes too.
            int nAid = networkData.Id;
            addressInfo.DeviceAddresses[0].Id = nAid;
        }

        private void Dtm_NetworkDataInfoChanged(Guid protocol, Guid dtm, FdtList<IdReference> references)
        {
            OnNetworkDataInfoChanged(protocol, dtm, references);
        }

        private void Dtm_AddressInfoChanged(Guid protocol, Guid dtm, FdtList<IdReference> references)
        {
            OnAddressedDeviceChanged(protocol, dtm, references);
        }
        #endregion
    }
}
