/*
 * Handler for a topology node that was added under a given parent node.
 */
namespace MelmeNix.Runtime
{
    public delegate void TopologyNodeAddedEventHandler(object sender, string nodeId, string parentNodeId);
}
