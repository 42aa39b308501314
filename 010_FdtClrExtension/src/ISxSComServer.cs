namespace Fdt.ClrExtension {
  /// <summary>
  /// A COM interface for accessing the UI of an type loaded from a satellite assembly.
  /// </summary>
  [System.Runtime.InteropServices.ComVisible(true)]
  public interface ISxSComServer {
    /// <summary>
    /// Loads the UI function defined by the specified data and returns a reference to it.
    /// </summary>
    /// <param name="dtmRootPath">The DTM root path.</param>
    /// <param name="assemblyInfo">A serialized assembly info object.</param>
    /// <param name="uiFunctionInfo">A serialized UI function info object.</param>
    /// <returns>
    /// The loaded UI function.
    /// </returns>
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1045:DoNotPassTypesByReference")]
    string LoadUiControl(ref string dtmRootPath, string assemblyInfo, string uiFunctionInfo);

    /// <summary>
    /// Starts the server object in the target .NET app-Domain.
    /// </summary>
    /// <param name="serializedInteractionManagerConfiguration">The interaction manager configuration.</param>
    /// <param name="callback">The transporter for calls back to the CLR Extension Gateway.</param>
    void Start(string serializedInteractionManagerConfiguration, ISxSTransporter callback);
  }
}
