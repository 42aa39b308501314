namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents the factory interface provided by a CLR Proxy.
  /// </summary>
  public interface IClrExtensionProxy {
    /// <summary>
    /// Returns an object loader to load the CLR object for this proxy.
    /// </summary>
    /// <param name="surrogateTarget">The target runtime version and platform.</param>
    /// <param name="surrogateConfiguration">The interaction manager and AppDomain configurations and the child process manager.</param>
    /// <returns>An object that can be used to load the CLR objects of this CLR extension.</returns>
    IObjectLoader GetObjectLoader(SurrogateTarget surrogateTarget, SurrogateConfiguration surrogateConfiguration);
  }
}
