namespace Fdt.ClrExtension {
  /// <summary>
  /// The CLR version and platform a surrogate of a CLR extension runs with.
  /// </summary>
  public class SurrogateTarget {
    /// <summary>
    /// Initializes a new instance of the <see cref="SurrogateTarget"/> class.
    /// </summary>
    /// <param name="targetClr">The target CLR.</param>
    /// <param name="targetPlatform">The target platform.</param>
    public SurrogateTarget(Fdt.Deployment.TargetCLR targetClr, Fdt.Deployment.TargetPlatform targetPlatform) {
      TargetClr = targetClr;
      TargetPlatform = targetPlatform;
    }

    /// <summary>
    /// Gets the target CLR.
    /// </summary>
    public Fdt.Deployment.TargetCLR TargetClr { get; private set; }

    /// <summary>
    /// Gets the target platform.
    /// </summary>
    public Fdt.Deployment.TargetPlatform TargetPlatform { get; private set; }
  }
}
