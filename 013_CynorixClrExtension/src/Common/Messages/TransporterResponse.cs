/*
 * Abstract base of the response messages; it adds nothing to the message id.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public abstract class TransporterResponse : TransporterMessage
  {
  }
}
