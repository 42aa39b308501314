/*
 * A request carrying a UI culture name, a DTM root path and the dynamic class reference of the
 * DTM.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class LoadDtmRequest : TransporterRequest
  {
    [DataMember]
    public string UiCulture { get; set; }

    [DataMember]
    public string DtmRootPath { get; set; }

    [DataMember]
    public Fdt.Dtm.DynamicClassReference DtmRef { get; set; }
  }
}
