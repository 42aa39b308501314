namespace Fdt.ClrExtension {
  /// <summary>
  /// The object loader of the frame application that routes each request to a CLR extension.
  /// </summary>
  public interface IClrExtensionManager : IObjectLoader {
    /// <summary>
    /// Initializes the object loaders of the given CLR extensions.
    /// </summary>
    /// <param name="extensions">The CLR extension manifests.</param>
    void Initialize(System.Collections.Generic.IEnumerable<ClrExtensionManifest> extensions);
  }
}
