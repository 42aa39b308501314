using System;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// A bus address of an FDT 2 DTM (address and designator as the DTM gives them).
    /// </summary>
    internal class CustomBusAddressFdt2 : CustomBusAddress
    {
        public CustomBusAddressFdt2(Guid protocolId, string fdtAddress, string fdtDesignator)
            : base(protocolId, fdtAddress, fdtDesignator, FDTVersion.FdtVersion2)
        {
        }
    }
}
