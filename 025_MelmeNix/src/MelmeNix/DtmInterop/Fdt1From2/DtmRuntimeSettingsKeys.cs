namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>Settings of the FDT1-from-2 interop.</summary>
    internal static class DtmRuntimeSettingsKeys
    {
        /// <summary>Disconnect the FDT 2 connections an FDT 1.2 DTM left open when its channel container goes away.</summary>
        internal const string SendDisconnectIfNotDisconnectedByDtmApp = "configuration/appSettings/settings/add[@key = \"SendDisconnectIfNotDisconnectedByDtmApp\"]";
    }
}
