namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents a user control.
  /// </summary>
  public interface IUiControl {
    /// <summary>
    /// Gets the size of the control.
    /// </summary>
    /// <returns>The size.</returns>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1024:UsePropertiesWhereAppropriate")]
    System.Drawing.Size GetControlSize();
  }
}
