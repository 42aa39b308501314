namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Names of the FDT 1.3 documents and of the FDT 1.2 channel parameter calls.</summary>
    internal static class FdtConstants
    {
        internal const string FDT_GET_ALL_PARAMETERS = "";
        internal const string NamespaceFdt1_3 = "http://www.fdt-jip.org/schema/FDT1_3_1";
        internal const string NamespaceFdt1_3Datatypes = "http://www.fdt-jip.org/schema/FDT1_3_1/Datatypes";
    }
}
