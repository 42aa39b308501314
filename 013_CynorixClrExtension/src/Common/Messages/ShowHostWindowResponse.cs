/*
 * Response to a show-window request, with an optional window handle.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class ShowHostWindowResponse : TransporterResponse
  {
    [DataMember(IsRequired = false)]
    public long? WindowHandle { get; set; }
  }
}
