namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Settings of the FDT 1.2 user interfaces.</summary>
    internal static class ApplicationSettings
    {
        internal const string SettingKey_ActiveXShowWaitCursor = "configuration/appSettings/settings/add[@key = \"ActiveXShowWaitCursor\"]";
    }
}
