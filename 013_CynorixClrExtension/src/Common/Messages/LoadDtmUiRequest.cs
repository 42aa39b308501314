using System.Runtime.Serialization;
using Fdt.Deployment;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// Asks the host process to load a UI function. The UI function info is one of several derived
  /// types, so it travels in a parameter carrier.
  /// </summary>
  [DataContract]
  public class LoadDtmUiRequest : TransporterRequest
  {
    [DataMember]
    public string UiCulture { get; set; }

    [DataMember]
    public string DtmRootPath { get; set; }

    [DataMember]
    public AssemblyInfo AssemblyInfo { get; set; }

    [DataMember]
    public ParameterCarrier UiFunctionInfo { get; set; }

    public static UiFunctionInfo Resolve(LoadDtmUiRequest request)
    {
      return (UiFunctionInfo)ParameterCarrier.Resolve(request.UiFunctionInfo);
    }
  }
}
