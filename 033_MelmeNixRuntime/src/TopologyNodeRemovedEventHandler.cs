/*
 * Handler for a topology node that was removed from a given parent node.
 */
namespace MelmeNix.Runtime
{
    public delegate void TopologyNodeRemovedEventHandler(object sender, string nodeId, string parentNodeId);
}
