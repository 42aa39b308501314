namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Values of the supportLevel attribute of an FDT 1.2 protocol.</summary>
    internal static class ProtocolSupportLevels
    {
        internal const string eSupportedProtocol = "supported";
        internal const string eRuntimeRequiredProtocol = "runtimeRequired";
        internal const string eDTMRequiredProtocol = "dtmRequired";
        internal const string eRequiredProtocol = "required";
    }
}
