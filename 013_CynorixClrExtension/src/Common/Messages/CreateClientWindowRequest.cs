/*
 * A data-contract request whose only member is the object reference of a UI function.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class CreateClientWindowRequest : TransporterRequest
  {
    [DataMember]
    public ObjectReference DtmUiFunction { get; set; }
  }
}
