namespace MelmeNix.Runtime.ComponentImplementation.Project
{
  using System;
  using MelmeNix.DtmRuntime;
  using MelmeNix.DtmRuntime.Data;
  using MelmeNix.Runtime.Exceptions;
  using MelmeNix.Runtime.Resources;

  /// <summary><para>Implements a device type manager node (DTM node) within the network topology.</para>  
  /// <para>The implementation of the interface <see cref="ITopologyNode"/>. </para></summary>
  internal class DtmTopologyNode : TopologyNodeBase, IDtmRuntimeTopologyNode, IDtmRuntimeDtmNode, IDTMTopologyNode
  {
    #region Constructors

    /// <summary>Used by the factory.</summary>
    protected internal DtmTopologyNode(IBaseAspects @as, IDtmRuntimeTopology by, ITopologyNodeData @do)
      : base(@as, by, @do)
    {
      // Overwrite the default node type with a specialized type.
      TopologyNodeData.Type = TopologyNodeType.DtmNode;
    }

    #endregion


    #region ITopologyNode Members

    /// <summary>Gets the communication channel ID for this topology node and the given parent node.</summary>
    public override String GetCommChannelID(String parentNodeId)
    {
      // ParentNodes, ChannelIDs and ChannelLabels are parallel lists indexed by parent position;
      // an unknown parent gives index -1, which makes the indexer throw and ends in the causal
      // exception below.
      try
      {
        int index = this.TopologyNodeData.ParentNodes.IndexOf(parentNodeId);
        String channelId = TopologyNodeData.ChannelIDs[index];

        // An empty channel ID is normalized to null so callers compare against a single "no
        // channel" value.
        return String.IsNullOrEmpty(channelId) ? null : channelId;
      }
      catch (Exception exc)
      {
        throw RuntimeFrameException.GetCausalException(null, TopologyResources.Topology009, exc);
      }
    }


    /// <summary>Gets the communication channel label for this topology node and the given parent node.</summary>
    public override String GetCommChannelLabel(String parentNodeId)
    {
      // It's better to return the channel ID than throwing an exception because the Frame
      // does not validate if the channel label has been successfully written into the DTM.

      // To get the channel ID we call the local GetCommChannelID, which may still throw, yet unlikely.
      // Performance should be considered if the worst case happens (exception).

      try
      {
        int index = this.TopologyNodeData.ParentNodes.IndexOf(parentNodeId);

        if (index == -1) // This DTM is not a child of the parent node.
        {
          return null;
        }

        String channelLabel = TopologyNodeData.ChannelLabels[index];

        return String.IsNullOrEmpty(channelLabel) ? null : channelLabel; // Normalize the return value.
      }
      catch (Exception)
      {
        // Falls back to the channel ID when the label list is shorter than the parent list or
        // otherwise fails; this call may still throw.
        return GetCommChannelID(parentNodeId);
      }
    }


    /// <summary>Gets the child nodes that are connected to this node through the given communication channel.</summary>
    public override ITopologyNodeCollection GetChildrenInChannel(String channelId)
    {
      String nodeId = this.NodeID;

      // The child ID list is cloned so the filter works on a snapshot; the ID is copied into a
      // local for the lambda.
      return this.DtmTopology.CreateCollectionByNodeIds(this.TopologyNodeData.ChildNodes.Clone(),
        node => ((ITopologyNode)node).GetCommChannelID(nodeId) == channelId);
    }

    #endregion


    #region Sibling Search

    /// <summary>Gets a collection of topology nodes that are considered siblings of this node.</summary>
    /// <param name="isChannelBasedSearch"><para> If true you will also get siblings that are not in the same communication channel as this node.</para>
    /// <para>If false only siblings from the same communication channel as this node will be returned.</para></param>
    /// <param name="bothWays"><para> If false this node itself is left out of the result.</para>
    /// <para>If true this node itself is included in the result.</para></param>
    public ITopologyNodeCollection GetSiblingNodes(Boolean isChannelBasedSearch, Boolean bothWays)
    {
      var siblingsNodeIDs = new System.Collections.Generic.List<string>();

      // A node without parents is a root node, so its siblings are the other root nodes.
      if (this.ParentNodeIDs.Count == 0)
      {
        foreach (ITopologyNode rootNode in ((ITopology)this.DtmTopology).RootNodes)
        {
          if (!bothWays && rootNode == this)
          {
            continue;
          }
          siblingsNodeIDs.Add(rootNode.NodeID);
        }
      }
      else
      {
        foreach (var parentNodeID in this.ParentNodeIDs)
        {
          var parentNode = (ITopologyNode)this.DtmTopology.FindNode(parentNodeID);
          // The channel is looked up per parent, because a node may sit in a different channel
          // under each parent.
          var channelID = this.GetCommChannelID(parentNodeID);

          foreach (ITopologyNode siblingNode in parentNode.ChildNodes)
          {
            if (bothWays || siblingNode != this)
            {
              // When the flag is true, every child of the parent counts as a sibling, whatever its
              // channel.
              if (isChannelBasedSearch)
              {
                siblingsNodeIDs.Add(siblingNode.NodeID);
              }
              else
              {
                var siblingChannelID = siblingNode.GetCommChannelID(parentNodeID);

                if (siblingChannelID == channelID)
                {
                  siblingsNodeIDs.Add(siblingNode.NodeID);
                }
              }
            }
          }
        }
      }

      // A sibling reached through several parents is added once per parent, so duplicate IDs are
      // passed on here.
      return this.DtmTopology.CreateCollectionByNodeIds(siblingsNodeIDs, null);
    }
    #endregion


    #region Ctrl-based Mutation

    /// <summary><para>Appends the new parent node to this node's list of parents.</para>
    /// <para>Sets the parent node channel ID and label for this node.</para></summary>
    public void AddParent(IDtmRuntimeTopologyNode parent, String channelID, String channelLabel)
    {
      // The parent is appended first so that the new channel ID and label land at the same index
      // as the new parent ID.
      base.AddParent(parent);

      ITopologyNodeData data = this.TopologyNodeData;
      data.ChannelIDs.Add(channelID);
      data.ChannelLabels.Add(channelLabel);
    }


    /// <summary>Removes the given node as a parent node from this node.</summary>
    public override void RemoveParent(IDtmRuntimeTopologyNode parent)
    {
      // The index must be read before the base call removes the parent ID, otherwise the matching
      // channel entry could no longer be found.
      Int32 index = this.TopologyNodeData.ParentNodes.IndexOf(((ITopologyNode)parent).NodeID);

      base.RemoveParent(parent);

      ITopologyNodeData data = this.TopologyNodeData;
      data.ChannelIDs.RemoveAt(index);

      // The label list may be shorter than the ID list, so the label is only removed when an entry
      // exists at this index.
      if (data.ChannelLabels.Count > index)
      {
        data.ChannelLabels.RemoveAt(index);
      }
    }
    #endregion
  }
}
