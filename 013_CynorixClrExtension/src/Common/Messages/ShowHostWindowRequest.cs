using System.Runtime.Serialization;

namespace Cynorix.ClrExtension.Common.Messages
{
[DataContract]
  public class ShowHostWindowRequest : TransporterRequest
  {
    [DataMember]
    public HostWindowReference WindowReference { get; set; }
  }
}
