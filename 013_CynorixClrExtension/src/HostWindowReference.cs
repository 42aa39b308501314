using System;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension
{
  /// <summary>
  /// This class encapsulates static information about the <see cref="CynorixWindowsClientHostWindow"/> instance.
  /// </summary>
  [DataContract]
  public class HostWindowReference : FdtDatatype<HostWindowReference>
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="HostWindowReference"/> class.
    /// </summary>
    public HostWindowReference()
    {
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="HostWindowReference"/> class.
    /// </summary>
    public HostWindowReference(Guid reference)
    {
      Reference = reference;
    }

    /// <summary>
    /// Gets the reference to window.
    /// </summary>
    /// <value>The reference to which this container instance is connected.</value>
    [DataMember(IsRequired = true)]
    public Guid Reference { get; set; }
  }
}
