// Stand-in FDT 2 DTM: the network data (INetworkData) of the stand-in device DTM.
using System;
using System.Linq;
using Fdt;
using Fdt.Dtm.Network;

namespace SimDtmFdt2
{
    /// <summary>
    /// The protocol of the device DTM (SimBus) and its address on the simulated bus; setting the
    /// address moves the device there. The DTM has no further network data.
    /// </summary>
    public sealed class SimNetworkData : INetworkData
    {
        private readonly SimDtm _dtm;
        private FdtList<BusCategory> _activeProtocols;

        public SimNetworkData(SimDtm dtm)
        {
            _dtm = dtm;
        }

        public event AddressInfoChangedEventHandler AddressInfoChanged;

        public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;

        public FdtList<BusCategory> ActiveProtocols
        {
            get { return _activeProtocols ?? new FdtList<BusCategory> { new BusCategory(SimCommunicationChannel.SimBusProtocolId, "SimBus", BusCategory.CategoryType.Host) }; }
            set { _activeProtocols = value; }
        }

        public AddressInfo GetAddressInfo(Guid protocolId)
        {
            CheckProtocol(protocolId);
            return new AddressInfo
            {
                ProtocolId = protocolId,
                DeviceAddresses = new FdtList<DeviceAddress> { new DeviceAddress { Id = 1, Address = _dtm.Data.Address } }
            };
        }

        public void SetAddressInfo(AddressInfo deviceAddresses)
        {
            CheckProtocol(deviceAddresses.ProtocolId);
            var address = deviceAddresses.DeviceAddresses == null ? null : deviceAddresses.DeviceAddresses.FirstOrDefault();
            if (address == null || string.IsNullOrEmpty(address.Address))
            {
                throw new FdtInvalidValueException("No device address.");
            }
            _dtm.MoveTo(address.Address);
        }

        public NetworkDataInfo GetNetworkDataInfo(Guid protocolId)
        {
            CheckProtocol(protocolId);
            return new NetworkDataInfo { NetworkDataItems = new FdtList<NetworkDataItem>() };
        }

        public void SetNetworkData(NetworkData networkData)
        {
            throw new FdtInvalidValueException("The DTM has no network data item " + (networkData == null ? null : networkData.Id.ToString()) + ".");
        }

        private static void CheckProtocol(Guid protocolId)
        {
            if (protocolId != SimCommunicationChannel.SimBusProtocolId)
            {
                throw new FdtInvalidValueException("Unknown protocol " + protocolId + ".");
            }
        }
    }
}
