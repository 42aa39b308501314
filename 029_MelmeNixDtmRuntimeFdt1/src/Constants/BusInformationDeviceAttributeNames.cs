namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Attribute names of the bus information fragments (ExtendedProperties) of an FDT 1.2 DTM.</summary>
    internal static class BusInformationDeviceAttributeNames
    {
        internal const string ProtocolId = "protocolId";
    }
}
