/*
 * A response returning an object reference for the DTM and its resolved root path.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class LoadDtmResponse : TransporterResponse
  {
    [DataMember]
    public ObjectReference DtmReference { get; set; }

    [DataMember]
    public string ResolvedDtmRootPath { get; set; }
  }
}
