// Stand-in for the FDT 2 common components: addresses and network data of a DTM.
using System;

namespace Fdt.Dtm.Network
{
    public interface INetworkData
    {
        event AddressInfoChangedEventHandler AddressInfoChanged;
        event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;
        FdtList<BusCategory> ActiveProtocols { get; set; }
        AddressInfo GetAddressInfo(Guid protocolId);
        void SetAddressInfo(AddressInfo deviceAddresses);
        NetworkDataInfo GetNetworkDataInfo(Guid protocolId);
        void SetNetworkData(NetworkData networkData);
    }
}
