namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Settings of the FDT 1.2 surrogate managers.</summary>
    internal static class SettingTagConstants
    {
        internal const string UseSharedSurrogateAppdomain = "configuration/appSettings/settings/fdt1Surrogate/add[@key = \"UseSharedSurrogateAppDomain\"]";
    }
}
