namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents the method that handles the UiCLose request event of an object.
  /// </summary>
  public delegate void UiCloseRequestEventHandler();
}
