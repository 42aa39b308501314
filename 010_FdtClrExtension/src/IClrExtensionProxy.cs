namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents the factory interface provided by a CLR Proxy.
  /// </summary>
  public interface IClrExtensionProxy {
    /// <summary>
    /// Returns an object loader to load the CLR object for this proxy.
    /// </summary>
    /// <param name="targetRuntimeVersion">The target runtime version.</param>
    /// <param name="targetPlatform">The target platform.</param>
    /// <param name="interactionManagerConfiguration">The configuration.</param>
    /// <param name="localUiHost">The local UI host.</param>
    /// <param name="appDomainConfiguration">The application domain configuration.</param>
    /// <returns>An object that can be used to load the CLR objects of this CLR extension.</returns>
    IObjectLoader GetObjectLoader(
      Fdt.Deployment.TargetCLR targetRuntimeVersion,
      Fdt.Deployment.TargetPlatform targetPlatform,
      string interactionManagerConfiguration,
      IUiHost localUiHost,
      string appDomainConfiguration);
  }
}
