namespace MelmeNix.Runtime.Utilities.Native
{
    /// <summary>DPI awareness of a process (shcore.dll PROCESS_DPI_AWARENESS).</summary>
    internal enum ProcessDpiAwareness
    {
        ProcessDpiUnaware = 0,
        ProcessSystemDpiAware = 1,
        ProcessPerMonitorDpiAware = 2
    }
}
