/*
 * A response returning an object reference for the static function and the resolved root path.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class LoadStaticFunctionResponse : TransporterResponse
  {
    [DataMember]
    public ObjectReference StaticFunctionReference { get; set; }

    [DataMember]
    public string ResolvedDtmRootPath { get; set; }
  }
}
