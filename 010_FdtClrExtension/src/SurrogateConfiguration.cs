namespace Fdt.ClrExtension {
  /// <summary>
  /// The configuration an <see cref="IClrExtensionProxy"/> hands to its surrogate.
  /// </summary>
  public class SurrogateConfiguration {
    /// <summary>
    /// Gets or sets the serialized AppDomain extension configuration.
    /// </summary>
    public string AppDomainExtensionConfiguration { get; set; }

    /// <summary>
    /// Gets or sets the serialized interaction manager configuration.
    /// </summary>
    public string InteractionManagerConfiguration { get; set; }

    /// <summary>
    /// Gets or sets a value indicating whether the surrogate process is shut down by force.
    /// </summary>
    public bool ForceShutdown { get; set; }

    /// <summary>
    /// Gets or sets the manager that registers started surrogate processes.
    /// </summary>
    public IChildProcessManager ChildProcessManager { get; set; }
  }
}
