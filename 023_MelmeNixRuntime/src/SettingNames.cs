namespace MelmeNix.Runtime
{
    /// <summary>
    /// Names of settings under the names the FDT versioning reads them.
    /// </summary>
    internal static class SettingNames
    {
        /// <summary>The FDT major versions to load runtimes for ("1, 2, 3"); the setting EnabledFdtVersions.</summary>
        public const string Fdt_Interoperability_Types = DllSettingConstants.EnabledFdtVersions;
    }
}
