namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Paths of the FDT 1.2 type information of a DTM or device type.</summary>
    internal static class TypeInfoFdt1
    {
        internal const string DtmTypeInfoXPath = ".//d:BtmBlockType";
        internal const string DeviceTypeTypeInfoXPath = ".//d:DtmDeviceType";
        internal const string IdentificationTagXPath = ".//*[local-name()='VersionInformation']";
    }
}
