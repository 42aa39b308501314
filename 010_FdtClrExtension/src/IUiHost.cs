namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents a UI host.
  /// </summary>
  public interface IUiHost {
    /// <summary>
    /// Creates the window.
    /// </summary>
    /// <param name="configuration">The configuration.</param>
    /// <param name="uiStatus">The UI status.</param>
    /// <param name="standardActions">The standard actions.</param>
    /// <param name="customActions">The custom actions.</param>
    /// <returns>The host element.</returns>
    IUiHostWindow CreateWindow(
      HostWindowConfiguration configuration,
      IUiStatusFacade uiStatus, 
      Fdt.Dtm.Ui.IStandardActions standardActions, 
      Fdt.Dtm.Ui.IApplicationSpecificActions customActions);
  }
}
