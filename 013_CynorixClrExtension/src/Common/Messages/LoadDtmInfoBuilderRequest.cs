/*
 * A request carrying a DTM root path and the dynamic class reference of a DTM info builder.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class LoadDtmInfoBuilderRequest : TransporterRequest
  {
    [DataMember]
    public string DtmRootPath { get; set; }

    [DataMember]
    public Fdt.Dtm.DynamicClassReference DtmInfoRef { get; set; }
  }
}
