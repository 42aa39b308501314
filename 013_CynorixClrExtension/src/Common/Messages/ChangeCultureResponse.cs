/*
 * An empty data-contract response that serializes only the inherited message id.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class ChangeCultureResponse : TransporterResponse
  {
  }
}
