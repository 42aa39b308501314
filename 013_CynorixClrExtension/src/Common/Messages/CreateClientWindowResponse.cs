/*
 * A response whose one member is a window handle, held as a long so it fits on 32-bit and 64-bit
 * processes.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class CreateClientWindowResponse : TransporterResponse
  {
    [DataMember]
    public long WindowHandle { get; set; }
  }
}
