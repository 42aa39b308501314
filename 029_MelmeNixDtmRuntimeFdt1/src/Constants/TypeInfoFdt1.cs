namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Paths of the FDT 1.2 type information of a DTM or device type.</summary>
    internal static class TypeInfoFdt1
    {
        internal const string DtmTypeInfoXPath = ".//fdt:DtmDeviceType";
        internal const string DeviceTypeTypeInfoXPath = ".//fdt:DeviceType";
        internal const string IdentificationTagXPath = ".//fdt:VersionInformation";
    }
}
