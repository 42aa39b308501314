using Fdt.Dtm.Network;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// A bus address of an FDT 3 DTM with its FDT 3 device address.
    /// </summary>
    public interface ICustomBusAddressFdt3 : ICustomBusAddress
    {
        DeviceAddress GetFdt3DeviceAddress();
    }
}
