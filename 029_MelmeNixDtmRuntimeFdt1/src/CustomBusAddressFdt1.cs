/*
 * A bus address for FDT 1.2 that passes the protocol, address string and partial bus information
 * to the base class and keeps the raw bus information XML, which GetFdt1BusInformationXml returns
 * unchanged.
 */
using System;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt1
{
    internal class CustomBusAddressFdt1 : MelmeNix.Runtime.CustomBusAddress, ICustomBusAddressFdt1
    {
        private readonly string _busInformation;

        public CustomBusAddressFdt1(Guid protocolId, string busAddressString, string partialBusInformation, string busInformation)
            : base(protocolId, busAddressString, partialBusInformation, MelmeNix.Runtime.FDTVersion.FdtVersion12)
        {
            _busInformation = busInformation;
        }

        public string GetFdt1BusInformationXml()
        {
            return _busInformation;
        }
    }
}
