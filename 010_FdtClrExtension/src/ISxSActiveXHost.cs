namespace Fdt.ClrExtension {
  /// <summary>
  /// Defines an ActiveX interface to the managed object loader.
  /// </summary>
  [System.Runtime.InteropServices.ComVisible(true)]
  public interface ISxSActiveXHost {
    /// <summary>
    /// Creates a control from an object reference string.
    /// </summary>
    /// <param name="objectReference">The object reference string (of a <see cref="HostWindowReference"/>).</param>
    /// <remarks>
    /// This method must be invoked by the ActiveX control creation code inside the client and before the control itself is inserted into the client's native window.
    /// The resulting UI must be obtained by calling the generic <code>GetUserControl</code> on the <see cref="ISxSComServer"/> interface from within the ActiveX host control itself (generic host) after the .NET control has been inserted into it.
    /// </remarks>
    void LoadUiControl(string objectReference);
  }
}
