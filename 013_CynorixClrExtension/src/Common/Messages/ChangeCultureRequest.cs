/*
 * A data-contract request whose only serialized member is a culture name.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class ChangeCultureRequest : TransporterRequest
  {
    [DataMember]
    public string CultureName { get; set; }
  }
}
