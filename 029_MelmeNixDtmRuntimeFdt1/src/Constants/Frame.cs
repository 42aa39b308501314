namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Setting keys of the frame as the FDT 1.2 runtime reads them.</summary>
    internal static class Frame
    {
        internal static class SettingsIds
        {
            internal static class FrameProject
            {
                internal const string TreatProgIdAvailableFdt1DtmAsInstalled = MelmeNix.Runtime.DllSettingConstants.TreatProgIdAvailableFdt1DtmAsInstalled;
            }
        }
    }
}
