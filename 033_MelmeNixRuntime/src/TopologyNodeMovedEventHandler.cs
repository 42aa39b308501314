/*
 * Handler for a node moved between parents, giving source and target node and channel IDs.
 */
namespace MelmeNix.Runtime
{
    public delegate void TopologyNodeMovedEventHandler(object sender, string nodeId, string fromTopologyNodeId, string fromChannelId, string toTopologyNodeId, string toChannelId);
}
