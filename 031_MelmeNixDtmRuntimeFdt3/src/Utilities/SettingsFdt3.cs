namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Settings of the FDT 3 DTM container manager (XPaths into the runtime frame's configuration: appSettings/settings/add key/value, as DllSettingConstants).
    /// </summary>
    internal static class SettingsFdt3
    {
        /// <summary>The number of running FDT 3 DTMs up to which unused DTMs are kept.</summary>
        public const string DtmContainerMinDtmCount = "configuration/appSettings/settings/add[@key = \"Fdt3DtmContainerMinDtmCount\"]";
    }
}
