using Fdt.Dtm.Functions;
using System;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension
{

  /// <summary>
  /// Class that encapsulates all required information to create a new <see cref="CynorixWindowsClientHostWindow"/>. 
  /// </summary>
  [DataContract]
  public class HostWindowConfiguration
  {
    /// <summary>
    /// Gets or sets SystemGuiLabel of the corresponding Host UI
    /// </summary>
    [DataMember(IsRequired = true)]
    public string SystemGuiLabel { get; set; }

    /// <summary>
    /// Gets or sets UI function of the corresponding Host UI
    /// </summary>
    [DataMember(IsRequired = true)]
    public UiFunction UiFunction { get; set; }

    /// <summary>
    /// Gets or sets Tagged name of the corresponding Device DTM which requested a new Host Window
    /// </summary>
    [DataMember(IsRequired = true)]
    public Guid DtmSystemTag { get; set; }

    /// <summary>
    /// Gets or sets if the UI should support modal behavior.
    /// </summary>
    [DataMember(IsRequired = true)]
    public bool IsModal { get; set; }
  }
}
