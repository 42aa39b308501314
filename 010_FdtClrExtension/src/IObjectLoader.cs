namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents a CLR object loader.
  /// </summary>
  public interface IObjectLoader : System.IDisposable {
    /// <summary>
    /// Creates an instance of a DTM implementation.
    /// </summary>
    /// <param name="dtmRootPath">The DTM root path.</param>
    /// <param name="dtmRef">The DTM reference.</param>
    /// <returns>The CLR DTM object.</returns>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1045:DoNotPassTypesByReference")]
    Fdt.Dtm.IDtm CreateDtmProxy(ref string dtmRootPath, Fdt.Dtm.DynamicClassReference dtmRef);

    /// <summary>
    /// Creates an instance of a DTM info builder implementation.
    /// </summary>
    /// <param name="dtmRootPath">The DTM root path.</param>
    /// <param name="dtmInfoRef">The DTM info reference.</param>
    /// <returns>The CLR DTM info builder object.</returns>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design",
      "CA1045:DoNotPassTypesByReference")]
    Fdt.Dtm.IDtmInfoBuilder CreateDtmInfoBuilderProxy(
      ref string dtmRootPath, 
      Fdt.Dtm.DynamicClassReference dtmInfoRef);

    /// <summary>
    /// Creates an instance of a DTM UI implementation.
    /// </summary>
    /// <param name="dtmRootPath">The DTM root path.</param>
    /// <param name="assemblyInfo">Information about the source assembly.</param>
    /// <param name="uiFunctionInfo">Information about the UI function.</param>
    /// <returns>The CLR DTM UI object.</returns>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1045:DoNotPassTypesByReference")]
    Fdt.Dtm.Ui.IDtmUiFunction CreateDtmUiFunctionProxy(
      ref string dtmRootPath,
      Fdt.Deployment.AssemblyInfo assemblyInfo, 
      Fdt.Deployment.UiFunctionInfo uiFunctionInfo);

    /// <summary>
    /// Creates an instance of a static function implementation.
    /// </summary>
    /// <param name="dtmRootPath">The DTM root path.</param>
    /// <param name="staticFunctionRef">The static function reference.</param>
    /// <returns>The CLR DTM static function object.</returns>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1045:DoNotPassTypesByReference")]
    Fdt.Dtm.Functions.IStaticFunction CreateStaticFunctionProxy(
      ref string dtmRootPath, 
      Fdt.Dtm.DynamicClassReference staticFunctionRef);

    /// <summary>
    /// Creates the host window.
    /// </summary>
    /// <param name="hostWindowConfiguration">The host window configuration.</param>
    /// <param name="closeRequestHandler">The close request handler.</param>
    /// <param name="dtmUiFunction">The dtm UI function.</param>
    /// <param name="uiStatus">The UI status.</param>
    /// <returns>A reference to the host window.</returns>
    HostWindowReference CreateHostWindow(
      HostWindowConfiguration hostWindowConfiguration,
      HostWindowCloseRequest closeRequestHandler,
      Fdt.Dtm.Ui.IDtmUiFunction dtmUiFunction,
      IUiStatusFacade uiStatus);

    /// <summary>
    /// Shows the host window.
    /// </summary>
    /// <param name="hostWindowReference">The host window reference.</param>
    void ShowHostWindow(HostWindowReference hostWindowReference);

    /// <summary>
    /// Closes the UI of the DTM.
    /// </summary>
    /// <param name="hostWindowReference">The host window reference.</param>
    void CloseDtmUserInterface(HostWindowReference hostWindowReference);

    /// <summary>
    /// Sets the focus to the DTM UI window.
    /// </summary>
    /// <param name="hostWindowReference">The host window reference.</param>
    void RequestFocus(HostWindowReference hostWindowReference);

    /// <summary>
    /// Changes the culture for a built-in DTM.
    /// </summary>
    /// <param name="culture">The new culture.</param>
    void ChangeCulture(System.Globalization.CultureInfo culture);
  }
}
