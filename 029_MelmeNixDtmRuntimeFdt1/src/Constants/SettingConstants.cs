/*
 * Configuration XPaths of the surrogate process settings, all under
 * appSettings/settings/fdt1Surrogate, each selecting the add element with a given key. Three
 * settings have defaults beside them, kept as strings so they read like configured text.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Settings of the FDT 1.2 surrogate process.</summary>
    internal static class SettingConstants
    {
        internal const string SettingFdt1SurrogatePath = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"Server\"]";
        /// <summary>
        /// The default server is a bare file name with no folder.
        /// </summary>
        internal const string ValueDefaultFdt1SurrogatePath = "Fdt1Surrogate.exe";
        internal const string SettingHighIntegrity = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"HighIntegrity\"]";
        internal const string ValueDefaultHighIntegrity = "false";
        internal const string SettingBTM = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"BTM\"]";
        internal const string SettingStartFDTMfg = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"StartFDTMfg\"]";
        internal const string SettingRunAsDLL = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"RunAsDLL\"]";
        internal const string SettingBitSetting = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"BitSetting\"]";
        /// <summary>
        /// The key actually read is StartUpWait, not the constant's name; its default follows on
        /// the next line.
        /// </summary>
        internal const string SettingSurrogateHostTimeOut = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"StartUpWait\"]";
        internal const string ValueDefaultSurrogateHostTimeout = "30000";
        internal const string SettingBrowserPolicySettings = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"BrowserPolicySettings\"]";
        /// <summary>
        /// The CA certificate and revocation list file settings have no defaults here.
        /// </summary>
        internal const string SettingCACertFile = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"CACertFile\"]";
        internal const string SettingCRLFile = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"CRLFile\"]";
    }
}
