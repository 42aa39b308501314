using System;

namespace MelmeNix.Runtime
{
    /// <summary>Event handling for Topology instances.</summary>
    public sealed class TopologyEvents : BaseEvents, ITopologyEvents
    {
        /// <summary>Gets notified if a task of the topology operation takes longer than expected.</summary>
        public event ProgressEventHandler Progress;

        /// <summary>Gets notified if a new node was added to the topology.</summary>
        public event TopologyNodeAddedEventHandler NodeAdded;

        /// <summary>Gets notified if a node was removed from the topology.</summary>
        public event TopologyNodeRemovedEventHandler NodeRemoved;

        /// <summary>Gets notified if a node was moved from one topology node to another node.</summary>
        public event TopologyNodeMovedEventHandler NodeMoved;

        /// <summary>Bubbles Progress events.</summary>
        /// <param name="sender">The original sender.</param>
        public void OnProgress(object sender, ProgressEventArgs args)
        {
            // The local copy keeps an unsubscribe on another thread from causing a
            // NullReferenceException between the null check and the call.
            ProgressEventHandler eventReference = Progress;
            if (eventReference == null)
                return;

            // Listener exceptions are logged and not rethrown, so the caller of OnProgress never
            // sees them. A throwing listener does skip the listeners after it in the invocation
            // list.
            try
            {
                eventReference(sender, args);
            }
            catch (Exception ex)
            {
                MelmeNix.Runtime.BaseEvents.LogException(ex);
            }
        }

        /// <summary>Bubbles NodeAdded events.</summary>
        /// <param name="sender">The original sender</param>
        /// <param name="nodeId">The id of the node that was added.</param>
        /// <param name="parentNodeId">The id of the parent node of the node that was added.</param>
        public void OnNodeAdded(object sender, string nodeId, string parentNodeId)
        {
            // The node ids are passed on as given, null included; nothing here checks them.
            TopologyNodeAddedEventHandler eventReference = NodeAdded;
            if (eventReference == null)
                return;

            try
            {
                eventReference(sender, nodeId, parentNodeId);
            }
            catch (Exception ex)
            {
                MelmeNix.Runtime.BaseEvents.LogException(ex);
            }
        }

        /// <summary>Bubbles NodeRemoved events.</summary>
        /// <param name="sender">The original sender</param>
        /// <param name="nodeId">The id of the node that was removed.</param>
        /// <param name="parentNodeId">The id of the parent node of the node that was removed.</param>
        public void OnNodeRemoved(object sender, string nodeId, string parentNodeId)
        {
            TopologyNodeRemovedEventHandler eventReference = NodeRemoved;
            if (eventReference == null)
                return;

            try
            {
                eventReference(sender, nodeId, parentNodeId);
            }
            catch (Exception ex)
            {
                MelmeNix.Runtime.BaseEvents.LogException(ex);
            }
        }

        /// <summary>Bubbles NodeMoved events.</summary>
        /// <param name="sender">The original sender.</param>
        /// <param name="nodeId">The id of the device that has been moved</param>
        /// <param name="fromTopologyNodeId">The id of the topology node from where the node was moved.</param>
        /// <param name="fromChannelId">The id of the channel to where the node was moved from.</param>
        /// <param name="toTopologyNodeId">The id of the topology node to where the node was moved.</param>
        /// <param name="toChannelId">The id of the channel to where the node was moved to.</param>
        public void OnNodeMoved(object sender, string nodeId, string fromTopologyNodeId, string fromChannelId, string toTopologyNodeId, string toChannelId)
        {
            // The argument order must match the handler signature: node, then the source topology
            // node and channel, then the target topology node and channel. All of them are
            // strings, so a swapped pair still compiles.
            TopologyNodeMovedEventHandler eventReference = NodeMoved;
            if (eventReference == null)
                return;

            try
            {
                eventReference(sender, nodeId, fromTopologyNodeId, fromChannelId, toTopologyNodeId, toChannelId);
            }
            catch (Exception ex)
            {
                MelmeNix.Runtime.BaseEvents.LogException(ex);
            }
        }
    }
}
