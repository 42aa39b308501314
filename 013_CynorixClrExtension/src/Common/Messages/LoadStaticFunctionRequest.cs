/*
 * A request carrying a DTM root path and the dynamic class reference of a static function.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class LoadStaticFunctionRequest : TransporterRequest
  {
    [DataMember]
    public string DtmRootPath { get; set; }

    [DataMember]
    public Fdt.Dtm.DynamicClassReference StaticFunctionRef { get; set; }
  }
}
