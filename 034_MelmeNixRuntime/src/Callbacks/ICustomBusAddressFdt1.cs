/*
 * Extends the custom bus address contract with FDT1 bus information returned as an XML string.
 */
namespace MelmeNix.Runtime.Callbacks
{
    public interface ICustomBusAddressFdt1 : ICustomBusAddress
    {
        string GetFdt1BusInformationXml();
    }
}
