/*
 * A data-contract request whose only member is the reference of a host window.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class CloseDtmUserInterfaceRequest : TransporterRequest
  {
    [DataMember]
    public HostWindowReference WindowReference { get; set; }
  }
}
