namespace Fdt.ClrExtension.Container {
  /// <summary>
  /// Marks a class as an internal component of the CLR extension, not part of its public API.
  /// </summary>
  [System.AttributeUsage(System.AttributeTargets.Class, Inherited = false)]
  public sealed class InternalComponentAttribute : System.Attribute {
  }
}
