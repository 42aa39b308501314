/*
 * Topology change notifications: progress, plus node added, removed and moved, with handlers that
 * carry node and parent IDs.
 */
namespace MelmeNix.Runtime
{
    /// <summary>
    /// Events of the topology.
    /// </summary>
    public interface ITopologyEvents
    {
        event ProgressEventHandler Progress;
        event TopologyNodeAddedEventHandler NodeAdded;
        event TopologyNodeRemovedEventHandler NodeRemoved;
        event TopologyNodeMovedEventHandler NodeMoved;
    }
}
