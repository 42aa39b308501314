/*
 * A response returning an object reference for the DTM info and the root path as resolved there.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class LoadDtmInfoBuilderResponse : TransporterResponse
  {
    [DataMember]
    public ObjectReference DtmInfoReference { get; set; }

    [DataMember]
    public string ResolvedDtmRootPath { get; set; }
  }
}
