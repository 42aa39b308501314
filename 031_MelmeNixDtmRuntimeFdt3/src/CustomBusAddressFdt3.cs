using System;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using Fdt.Dtm.Network;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    ///     The implementation of the ICustomBusAddressFdt3 interface.
    /// </summary>
    internal class CustomBusAddressFdt3 : CustomBusAddress, ICustomBusAddressFdt3
    {
        /// <summary>
        /// Keeps the original FDT 3 address object so callers can get it back alongside the base
        /// class string form.
        /// </summary>
        private readonly DeviceAddress m_deviceAddress;

        /// <summary>
        ///     Initializes a new instance of the <see cref="CustomBusAddressFdt3" /> class.
        /// </summary>
        /// <param name="protocolId">The protocol id of this bus address.</param>
        /// <param name="fdtAddress">The address of this bus address.</param>
        /// <param name="fdtDesignator">The designator of this bus address.</param>
        /// <param name="deviceAddress">The address of this bus address.</param>
        public CustomBusAddressFdt3(Guid protocolId, string fdtAddress, string fdtDesignator, DeviceAddress deviceAddress) :
            base(protocolId, fdtAddress, fdtDesignator, new FDTVersion(3, 0, 0, 0))
        {
            m_deviceAddress = deviceAddress;
        }

        /// <summary>
        ///     Gets the Fdt3.Dtm.Network.DeviceAddress.
        /// </summary>
        public DeviceAddress GetFdt3DeviceAddress()
        {
            return m_deviceAddress;
        }


    }
}
