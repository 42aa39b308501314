/*
 * A request carrying two configuration texts as plain strings, one for an interaction manager and
 * one for an app domain extension.
 */
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  [DataContract]
  public class InitializeRequest : TransporterRequest
  {
    [DataMember]
    public string InteractionManagerConfiguration { get; set; }

    [DataMember]
    public string AppDomainExtensionConfiguration { get; set; }
  }
}
