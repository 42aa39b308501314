namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Settings of the FDT 3 runtime (XPaths into the runtime frame's configuration: appSettings/settings/add key/value, as DllSettingConstants).
    /// </summary>
    internal static class FdtSettings
    {
        /// <summary>The trace level the last DTM was run with.</summary>
        public const string TracingLastDTMTraceLevel = "configuration/appSettings/settings/add[@key = \"Fdt3LastDtmTraceLevel\"]";
    }
}
