using Fdt.ClrExtension;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager
{
	/// <summary>
	/// Represents a method that handles events used to request that a hosted window be closed.
	/// </summary>
	/// <param name="hostWindow">The window being closed. This must not be <c>null</c>.</param>
	internal delegate void HostWindowCloseRequest(HostWindowReference hostWindow);
}
