namespace Fdt.ClrExtension {
  /// <summary>
  /// Describes an object of a DTM to be loaded by an <see cref="IObjectLoader"/>.
  /// </summary>
  public class DtmObjectLoadingInfo {
    /// <summary>
    /// Gets or sets the id of the DTM's device type.
    /// </summary>
    public System.Guid DtmTypeId { get; set; }

    /// <summary>
    /// Gets or sets the DTM root path. The loader sets it to the folder the object was loaded from.
    /// </summary>
    public string DtmRootPath { get; set; }

    /// <summary>
    /// Gets or sets the reference to the class of the object (assembly and class name).
    /// </summary>
    public Fdt.Dtm.DynamicClassReference DtmObjectRef { get; set; }

    /// <summary>
    /// Gets or sets the system tag of the DTM instance the object belongs to.
    /// </summary>
    public System.Guid DtmSystemTag { get; set; }
  }
}
