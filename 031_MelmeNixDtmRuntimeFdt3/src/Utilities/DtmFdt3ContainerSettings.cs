namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Settings of the FDT 3 DTM containers (XPaths into the runtime frame's configuration: appSettings/settings/add key/value, as DllSettingConstants).
    /// </summary>
    internal static class DtmFdt3ContainerSettings
    {
        /// <summary>Milliseconds a container waits for its DTM to become idle.</summary>
        public const string DtmContainerCreationTimeOut = "configuration/appSettings/settings/add[@key = \"Fdt3DtmContainerCreationTimeOut\"]";

        /// <summary>Milliseconds a container waits for its running callbacks before it is released.</summary>
        public const string DtmContainerWaitRunningCallbackTimeout = "configuration/appSettings/settings/add[@key = \"Fdt3DtmContainerWaitRunningCallbackTimeout\"]";
    }
}
