using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// A message between the frame application and the host process; a response carries the id of
  /// its request.
  /// </summary>
  [DataContract]
  public abstract class TransporterMessage
  {
    [DataMember]
    public long MessageId { get; set; }
  }
}
