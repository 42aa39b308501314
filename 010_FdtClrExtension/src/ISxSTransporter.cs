namespace Fdt.ClrExtension {
  /// <summary>
  /// Interface definition for a Side-by-Side Transporter.
  /// </summary>
  [System.Runtime.InteropServices.ComVisible(true)]
  public interface ISxSTransporter {
    /// <summary>
    /// Handles an incoming request.
    /// </summary>
    /// <param name="request">The request.</param>
    /// <param name="type">The component specifier, i.e. the FQTN of the DTM interface, the UI function, or the static function.</param>
    /// <returns>A string representation of the answer.</returns>
    string HandleRequest(string request, string type);
  }
}
