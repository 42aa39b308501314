namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Settings of the FDT 2 runtime (XPaths into the runtime's settings).
    /// </summary>
    internal static class SettingKeys
    {
        /// <summary>The trace level handed to the FDT 2 DTMs.</summary>
        public const string TraceLevel = "configuration/appSettings/settings/add[@key = \"FDT2-TraceLevel\"]";

        /// <summary>The number of running DTMs above which unused DTMs are released.</summary>
        public const string MaxDtmInstancesBeforeGarbageCollection = "configuration/appSettings/settings/add[@key = \"MaxDtmInstancesBeforeGarbageCollection\"]";
    }
}
