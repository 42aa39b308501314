using System.Runtime.Serialization;

namespace Cynorix.ClrExtension.Common.Messages
{
  [DataContract]
  public class ShowHostWindowResponse : TransporterResponse
  {
    [DataMember(IsRequired = false)]
    public long? WindowHandle { get; set; }
  }
}
