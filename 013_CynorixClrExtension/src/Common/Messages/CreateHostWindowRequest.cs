/*
 * A request carrying a host window configuration and three object references, to a close request
 * handler, a UI function and a UI status, each given by id and interface.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class CreateHostWindowRequest : TransporterRequest
  {
    [DataMember]
    public HostWindowConfiguration WindowConfiguration { get; set; }

    [DataMember]
    public ObjectReference CloseRequestHandler { get; set; }

    [DataMember]
    public ObjectReference DtmUiFunction { get; set; }

    [DataMember]
    public ObjectReference UiStatus { get; set; }
  }
}
