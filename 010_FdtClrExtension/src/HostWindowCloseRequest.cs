namespace Fdt.ClrExtension {
  /// <summary>
  /// A method that is called when the required method is going to be closed.
  /// </summary>
  /// <param name="hostWindowReference">The host window reference.</param>
  public delegate void HostWindowCloseRequest(HostWindowReference hostWindowReference);
}
