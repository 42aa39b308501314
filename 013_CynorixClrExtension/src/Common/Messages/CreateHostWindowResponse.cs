/*
 * A response returning a host window reference, the same type the close request later takes.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class CreateHostWindowResponse : TransporterResponse
  {
    [DataMember]
    public HostWindowReference WindowReference { get; set; }
  }
}
