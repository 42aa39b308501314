/*
 * Describes a topology node by its id, parent and child node lists, channel ids and labels, and a
 * node type. The node type enum gives several alias names to its two values.
 */
using System;
using System.Collections.Generic;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Data
{
  public enum TopologyNodeType
  {
    /// <summary>
    /// Numbering starts at 1, so a default-initialized TopologyNodeType (0) matches no named
    /// member.
    /// </summary>
    CommChannelNode = 1,
    DTMNode,

    // The same node kinds under the names the topology's files use.
    CommChannel = CommChannelNode,
    EnvironmentCommChannel = CommChannelNode,
    DtmNode = DTMNode,
    Dtm = DTMNode
  }

  public interface ITopologyNodeData : ICustomizable, ILockable, IFlushable, IDisposable
  {
    NodeIdList ParentNodes { get; }
    string NodeId { get; }
    IList<string> ChannelIDs { get; }
    IList<string> ChannelLabels { get; }
    NodeIdList ChildNodes { get; }
    TopologyNodeType Type { get; set; }
  };

  public interface ITrackingChangeList<T> : IList<T>
  {
    void ReplaceItems(IEnumerable<T> items);
    void ReplaceOrAddItem(System.Predicate<T> match, T item);
  }
}
