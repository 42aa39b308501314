namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Parameter names the FDT 1.2 runtime's argument exceptions name.</summary>
    internal static class LogTags
    {
        internal const string INVALID_CHANNEL_ID = "channelId";
        internal const string NO_ITEM_FOUND = "index";
    }
}
