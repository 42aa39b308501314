/*
 * Describes a topology node for a channel: its identifier, editable caption, supported bus
 * protocols and FDT major version.
 */
using System.Collections.Generic;

namespace MelmeNix.Runtime
{
   public interface ICommChannelNode : ITopologyNode
   {
      string ChannelID { get; }
      string ChannelCaption { get; set; }
      IReadOnlyCollection<BusProtocol> SupportedProtocols { get; }
      int SupportedFdtMajorVersion { get; }
   }
}
