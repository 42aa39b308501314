/*
 * Configuration XPaths of two appSettings keys, each selecting the add element whose key attribute
 * names the setting.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Settings of the FDT 1.2 DTM containers.</summary>
    internal static class LegacySetting
    {
        internal const string DtmOnlineOperationDelay = "configuration/appSettings/settings/add[@key = \"DtmOnlineOperationDelay\"]";
        internal const string WaitUntilDisposeFinalized = "configuration/appSettings/settings/add[@key = \"WaitUntilDisposeFinalized\"]";
    }
}
