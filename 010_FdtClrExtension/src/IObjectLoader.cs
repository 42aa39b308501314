namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents a CLR object loader.
  /// </summary>
  public interface IObjectLoader : System.IDisposable {
    /// <summary>
    /// Creates an instance of a DTM implementation.
    /// </summary>
    /// <param name="dtmLoadingInfo">The DTM root path and reference; the root path is replaced by the path the DTM was loaded from.</param>
    /// <returns>The CLR DTM object.</returns>
    Fdt.Dtm.IDtm CreateDtmProxy(DtmObjectLoadingInfo dtmLoadingInfo);

    /// <summary>
    /// Creates an instance of a DTM info builder implementation.
    /// </summary>
    /// <param name="dtmLoadingInfo">The DTM root path and info builder reference.</param>
    /// <returns>The CLR DTM info builder object.</returns>
    Fdt.Dtm.IDtmInfoBuilder CreateDtmInfoBuilderProxy(DtmObjectLoadingInfo dtmLoadingInfo);

    /// <summary>
    /// Creates an instance of a DTM UI implementation.
    /// </summary>
    /// <param name="dtmLoadingInfo">The DTM root path and the reference of the UI function class.</param>
    /// <returns>The CLR DTM UI object.</returns>
    Fdt.Dtm.Ui.IDtmUiFunction CreateDtmUiFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo);

    /// <summary>
    /// Creates an instance of a static function implementation.
    /// </summary>
    /// <param name="dtmLoadingInfo">The DTM root path and static function reference.</param>
    /// <returns>The CLR DTM static function object.</returns>
    Fdt.Dtm.Functions.IStaticFunction CreateStaticFunctionProxy(DtmObjectLoadingInfo dtmLoadingInfo);

    /// <summary>
    /// Creates an instance of a static function (version 2) implementation.
    /// </summary>
    /// <param name="dtmLoadingInfo">The DTM root path and static function reference.</param>
    /// <returns>The CLR DTM static function object.</returns>
    Fdt.Dtm.Functions.IStaticFunction2 CreateStaticFunction2Proxy(DtmObjectLoadingInfo dtmLoadingInfo);

    /// <summary>
    /// Creates the control of a UI function created by <see cref="CreateDtmUiFunctionProxy"/>.
    /// </summary>
    /// <param name="dtmUiFunction">The DTM UI function.</param>
    /// <returns>A WinForms control, a WPF element or a window handle.</returns>
    object CreateDtmUiFunctionControl(Fdt.Dtm.Ui.IDtmUiFunction dtmUiFunction);

    /// <summary>
    /// Closes the control of a UI function.
    /// </summary>
    /// <param name="dtmUiFunction">The DTM UI function.</param>
    void CloseDtmUiFunctionControl(Fdt.Dtm.Ui.IDtmUiFunction dtmUiFunction);

    /// <summary>
    /// Changes the culture for a built-in DTM.
    /// </summary>
    /// <param name="culture">The new culture.</param>
    void ChangeCulture(System.Globalization.CultureInfo culture);
  }
}
