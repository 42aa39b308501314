namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager
{
    using Fdt.ClrExtension;

    /// <summary>
    /// Called when the host window in a child process signaled it was no more needed for the time being
    /// </summary>
    /// <param name="hostWindowReference">Identifies the window.</param>
    internal delegate void HostWindowCloseRequest(HostWindowReference hostWindowReference);
}
