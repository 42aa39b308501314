/*
 * A request that names, by its object reference, the registered object to dispose.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class DisposeRequest : TransporterRequest
  {
    [DataMember]
    public ObjectReference Target { get; set; }
  }
}
