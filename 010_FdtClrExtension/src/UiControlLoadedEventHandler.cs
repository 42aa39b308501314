namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents the method that handles the ControlLoaded event of an object.
  /// </summary>
  public delegate void UiControlLoadedEventHandler();
}
