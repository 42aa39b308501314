namespace Fdt.ClrExtension {
  /// <summary>
  /// Extends the IUiHost window to host native window HWNDs rather than
  /// WinForms Forms or WPF controls. 
  /// </summary>
  public interface IUiHostWindow2 : IUiHostWindow {
    /// <summary>
    /// Indicates whether the window can host native window handles or not.
    /// </summary>
    /// <remarks>The property is part of the API to allow to check this
    /// before actually calling the HostHwnd method.</remarks>
    bool SupportsHwndHosting {get; }

    /// <summary>
    /// Hosts a native window handle.
    /// </summary>
    /// <param name="hwnd">The native window handle.</param>
    void HostHwnd(System.IntPtr hwnd);
  }
}
