/*
 * Node of the logical topology with an ID, a system tag and links to its parents and children.
 * Because a node can have several parents, channel ID and label are asked per parent node.
 */
using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A node of the logical topology.
    /// </summary>
    public interface ITopologyNode
    {
        string NodeID { get; }
        Guid SystemTag { get; }
        ITopologyNodeCollection ParentNodes { get; }
        ITopologyNodeCollection ChildNodes { get; }
        ICustomAttributes CustomAttributes { get; }
        string GetCommChannelID(string parentNodeId);
        string GetCommChannelLabel(string parentNodeId);
        ITopologyNodeCollection GetChildrenInChannel(string channelId);
    }
}
