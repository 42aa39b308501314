namespace MelmeNix.Runtime.ComponentImplementation.Project
{
    using System;
    using System.Collections.ObjectModel;

    using MelmeNix.DtmRuntime;
    using MelmeNix.DtmRuntime.Data;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Resources;
    using Utilities.Fdt3;

    /// <summary>
    /// Base class for topology nodes
    /// </summary>
    internal abstract class TopologyNodeBase : BaseAspectsCore, IDtmRuntimeTopologyNode
    {
        #region Fields

        /// <summary>
        /// Undelying data
        /// </summary>
        private readonly ITopologyNodeData topologyNodeDataInternal;

        /// <summary>
        /// Lazy so the id is parsed to a Guid only when SystemTag is first read, and only once; a
        /// node id that is not a GUID string fails at that read, not at construction.
        /// </summary>
        private readonly Lazy<Guid> systemTag;

        /// <summary>
        /// Reference to the topology that owns this node
        /// </summary>
        private IDtmRuntimeTopology topology;

        #endregion

        #region Constructor

        protected internal TopologyNodeBase(IBaseAspects baseAspects, IDtmRuntimeTopology topology, ITopologyNodeData topologyNodeData)
            : base(baseAspects)
        {
            this.topologyNodeDataInternal = topologyNodeData;
            this.SetDtmTopology(topology);

            systemTag = new Lazy<Guid>(
                () =>
                {
                    string nodeId = this.TopologyNodeData.NodeId;
                    return GuidConverter.StringToGuid(nodeId);
                }
                );
        }

        #endregion

        #region properties

        /// <summary>
        /// Gets the corresponding DTM topology that references this node
        /// </summary>
        public IDtmRuntimeTopology DtmTopology
        {
            get
            {
                return topology;
            }
        }

        public ITopologyNodeData TopologyNodeData
        {
            get { return this.topologyNodeDataInternal; }
        }

        public ReadOnlyCollection<string> ChildNodeIDs
        {
            get 
            { 
                // Callers get a copy, so changing it does not change the node's stored child list.
                return TopologyNodeData.ChildNodes.Clone();
            }
        }

        /// <summary>
        /// Gets the parent node Id's
        /// </summary>
        public ReadOnlyCollection<string> ParentNodeIDs
        {
            get
            {
                return TopologyNodeData.ParentNodes.Clone();
            }
        }

        /// <summary>
        /// Gets the node Id (a string presentation of System.Guid). 
        /// </summary>
        public string NodeID
        {
            get { return TopologyNodeData.NodeId; }
        }

        public Guid SystemTag
        {
            get { return systemTag.Value; }
        }

        /// <summary>
        /// Gets the parent nodes as read only collection (<see cref="ITopologyNodeCollection"/>).
        /// </summary>
        /// <example>IDtmTopologyNode dtmNode = node.ParentNodes[0];</example>
        public ITopologyNodeCollection ParentNodes
        {
            get
            {
                // The collection is built from a copy of the id list, so it does not follow later
                // parent changes.
                ITopologyNodeCollection parentNodes = this.DtmTopology.CreateCollectionByNodeIds(this.TopologyNodeData.ParentNodes.Clone());
                return parentNodes;
            }
        }

        /// <summary>
        /// Gets the child nodes as read only collection (<see cref="ITopologyNodeCollection"/>).
        /// </summary>
        /// <example>IDtmTopologyNode dtmNode = node.ChildNodes[0];</example>
        public ITopologyNodeCollection ChildNodes
        {
            get
            {
                ITopologyNodeCollection childNodes = this.DtmTopology.CreateCollectionByNodeIds(this.TopologyNodeData.ChildNodes.Clone());
                return childNodes;
            }
        }

        public virtual ICustomAttributes CustomAttributes
        {
            get
            {
                try
                {
                    return ((ICustomizable)this.TopologyNodeData).CustomAttributes;
                }
                catch (Exception ex)
                {
                    // Any failure, including node data that does not implement ICustomizable, is
                    // rethrown as a runtime frame exception.
                    throw RuntimeFrameException.GetCausalException(this, TopologyResources.TopologyBase001, ex);
                }
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Returns the communication channel id to given parent (left side node).
        /// </summary>
        /// <param name="parentId">Parent node id.</param>
        /// <returns>Channel id or <c>null</c> if the given node is a root or parent id not found.</returns>
        public virtual string GetCommChannelID(string parentId)
        {
            // The base node has no channels; derived node types override these three methods.
            return null;
        }

        /// <summary>
        /// Returns the communication channel label to given parent (left side node).
        /// </summary>
        /// <param name="parentId">Parent node id.</param>
        /// <returns>Channel label or <c>null</c> if the given node is a root or parent id not found.</returns>
        public virtual string GetCommChannelLabel(string parentId)
        {
            return null;
        }

        /// <summary>
        /// Get all children nodes connected to the given channel.
        /// </summary>
        /// <param name="channelId">Id of communication channel.</param>
        /// <returns>Collection of nodes or <c>null</c> if channel id does not exist.</returns>
        public virtual ITopologyNodeCollection GetChildrenInChannel(string channelId)
        {
            return null;
        }

        /// <summary>
        /// Returns if this topology node equals the given one.
        /// </summary>
        /// <param name="other">Other topology node.</param>
        /// <returns>True if equal.</returns>
        public bool Equals(TopologyNodeBase other)
        {
            if (other == null)
            {
                return false;
            }

            // Equality and hash code both use only the node id, so two instances with the same id
            // are equal and hash the same.
            return this.TopologyNodeData.NodeId == other.TopologyNodeData.NodeId;
        }

        /// <summary>
        /// Returns if this topology node equals the given one.
        /// </summary>
        /// <param name="obj">Other topology node.</param>
        /// <returns>True if equal.</returns>
        public override bool Equals(object obj)
        {
            return this.Equals(obj as TopologyNodeBase);
        }

        /// <summary>
        /// Generate a hashcode by using the <see cref="TopologyNodeBase.ToString"/> method for feeding the output. 
        /// </summary>
        /// <returns>Combined hashcodes of internal objecs (topology objects).</returns>
        public override int GetHashCode()
        {
            return this.TopologyNodeData.NodeId.GetHashCode();
        }

        /// <summary>
        /// Value is the toString() of the topo node id.
        /// </summary>
        /// <returns>String which references the topo node.</returns>
        public override string ToString()
        {
            return this.TopologyNodeData.NodeId;
        }

        public virtual void AddChild(IDtmRuntimeTopologyNode newChild, string channelId)
        {
            if (newChild == null)
            {
                throw new ArgumentNullException("newChild");
            }

            // The child id is stored together with the channel it is connected to.
            this.TopologyNodeData.ChildNodes.Insert(newChild.NodeID, channelId);
        }

        public virtual void AddParent(IDtmRuntimeTopologyNode newParent)
        {
            if (newParent == null)
            {
                throw new ArgumentNullException("newParent");
            }

            this.TopologyNodeData.ParentNodes.Add(newParent.NodeID);
        }

        public virtual void RemoveChild(IDtmRuntimeTopologyNode toRemove)
        {
            if (toRemove == null)
            {
                throw new ArgumentNullException("toRemove");
            }

            this.TopologyNodeData.ChildNodes.Remove(toRemove.NodeID);
        }

        public virtual void RemoveParent(IDtmRuntimeTopologyNode toRemove)
        {
            if (toRemove == null)
            {
                throw new ArgumentNullException("toRemove");
            }

            this.TopologyNodeData.ParentNodes.Remove(toRemove.NodeID);
        }

        /// <summary>
        /// The cast throws if the node data does not implement IFlushable.
        /// </summary>
        public void FlushData()
        {
            ((IFlushable)this.TopologyNodeData).Flush();
        }

        /// <summary>
        /// Sets the topology that owns this node.
        /// </summary>
        /// <param name="deviceTopology">The owning topology.</param>
        private void SetDtmTopology(IDtmRuntimeTopology deviceTopology)
        {
            topology = deviceTopology;
        }

        #endregion
    }
}
