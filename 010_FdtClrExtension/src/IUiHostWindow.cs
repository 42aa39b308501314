namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents a window that hosts a UI control.
  /// </summary>
  public interface IUiHostWindow {
    /// <summary>
    /// Occurs when a user control has been loaded.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification = "Unfortunately, this is some published API.")]
    event UiControlLoadedEventHandler UiControlLoaded;

    /// <summary>
    /// Occurs immediately before the window is to be closed.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1009:DeclareEventHandlersCorrectly",
      Justification = "Unfortunately, this is some published API.")]
    event UiCloseRequestEventHandler UiCloseRequest;
    
    /// <summary>
    /// Hosts a WinForms UI control.
    /// </summary>
    /// <param name="userControl">The user control.</param>
    void HostWinFormsControl(System.Windows.Forms.Control userControl);

    /// <summary>
    /// Hosts a WPF UI conrtol.
    /// </summary>
    /// <param name="userControl">The user control.</param>
    void HostWpfControl(System.Windows.UIElement userControl);

    /// <summary>
    /// Forces the host window to close.
    /// </summary>
    void ForceClose();

    /// <summary>
    /// Gets the Win32 window handle.
    /// </summary>
    /// <value>The handle.</value>
    nint Win32Handle { get; }

    /// <summary>
    /// Sets the focus to the host window.
    /// </summary>
    void RequestFocus();
  }
}
