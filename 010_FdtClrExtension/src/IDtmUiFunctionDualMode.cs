namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents a DTM UI function that can be shown both modeless and modal.
  /// </summary>
  public interface IDtmUiFunctionDualMode : Fdt.Dtm.Ui.IDtmUiFunctionNonModal, Fdt.Dtm.Ui.IDtmUiFunctionModal {
  }
}
