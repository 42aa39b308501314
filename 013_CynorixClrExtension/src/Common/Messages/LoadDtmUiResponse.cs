/*
 * A response returning an object reference for the DTM UI and its resolved root path.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class LoadDtmUiResponse : TransporterResponse
  {
    [DataMember]
    public ObjectReference DtmUiReference { get; set; }

    [DataMember]
    public string ResolvedDtmRootPath { get; set; }
  }
}
