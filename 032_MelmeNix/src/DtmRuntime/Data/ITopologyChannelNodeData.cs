/*
 * Extends the topology node contract with a channel's id, caption, supported bus protocols and
 * supported FDT major version, all of them settable.
 */
using System;
using System.Collections.Generic;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Data
{
  public interface ITopologyChannelNodeData : ICustomizable, ILockable, IFlushable, IDisposable,
    ITopologyNodeData
  {
    string ChannelId { get; set; }
    string ChannelCaption { get; set; }
    IReadOnlyCollection<BusProtocol> SupportedProtocols { get; set; }
    int SupportedFdtMajorVersion { get; set; }
  };
}
