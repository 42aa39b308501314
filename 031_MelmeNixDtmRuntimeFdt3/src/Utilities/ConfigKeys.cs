namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Keys of the FDT 3 runtime's communication settings (XPaths into the runtime frame's configuration: appSettings/settings/add key/value, as DllSettingConstants).
    /// </summary>
    internal static class ConfigKeys
    {
        /// <summary>When set, the communication of the DTMs is logged under this identifier.</summary>
        public const string CommLogIdentifier = "configuration/appSettings/settings/add[@key = \"Fdt3CommLogIdentifier\"]";
    }
}
