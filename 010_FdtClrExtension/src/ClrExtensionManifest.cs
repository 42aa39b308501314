namespace Fdt.ClrExtension {
  /// <summary>
  /// Represents a Clr Extension Manifest.
  /// </summary>
  [System.Runtime.Serialization.DataContractAttribute()]
  public class ClrExtensionManifest : Fdt.FdtDatatype<ClrExtensionManifest> {
    /// <summary>
    /// Gets or sets the proxy assembly info.
    /// </summary>
    [System.Runtime.Serialization.DataMember(IsRequired=true)]
    public Fdt.Deployment.AssemblyInfo ProxyAssembly { get; set; }

    /// <summary>
    /// Gets or sets the name of the proxy class.
    /// </summary>
    [System.Runtime.Serialization.DataMember(IsRequired=true)]
    public string ProxyClassName { get; set; }

    /// <summary>
    /// Gets or sets a list of supported CLR target versions.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming",
      "CA1709:IdentifiersShouldBeCasedCorrectly",
      Justification="Unfortunately, this is some published API.")]
    [System.Runtime.Serialization.DataMember(IsRequired = true)]
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Usage", 
      "CA2227:CollectionPropertiesShouldBeReadOnly",
      Justification = "Unfortunately, this is some published API.")]
    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.Design", 
      "CA1002:DoNotExposeGenericLists",
      Justification="Unfortunately, this is some published API.")]
    public FdtList<Fdt.Deployment.TargetCLR> TargetCLRVersions { get; set; }

    /// <summary>
    /// Gets or sets the target platform.
    /// </summary>
    [System.Runtime.Serialization.DataMember(IsRequired = true)]
    public Fdt.Deployment.TargetPlatform TargetPlatformSupport { get; set; }
  }
}
