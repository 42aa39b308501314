namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents a DTM UI function that is also a command function.
  /// </summary>
  public interface IDtmUiCommandFunction : Fdt.Dtm.Ui.IDtmUiFunction, Fdt.Dtm.Functions.ICommandFunction {
  }
}
