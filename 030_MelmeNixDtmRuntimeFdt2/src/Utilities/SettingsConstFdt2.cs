namespace MelmeNix.Runtime.Const
{
    /// <summary>
    /// Settings of the FDT 2 DTM containers (XPaths into the runtime's settings).
    /// </summary>
    internal static class SettingsConstFdt2
    {
        /// <summary>Milliseconds a DTM user interface may take to open (and children to leave the offline lock).</summary>
        public const string DtmUiOpenTimeout = "configuration/appSettings/settings/add[@key = \"Fdt2DtmUiOpenTimeout\"]";

        /// <summary>Milliseconds to wait for a DTM to release its user interfaces.</summary>
        public const string DtmTimeoutReleaseGui = "configuration/appSettings/settings/add[@key = \"Fdt2DtmTimeoutReleaseGui\"]";
    }
}
