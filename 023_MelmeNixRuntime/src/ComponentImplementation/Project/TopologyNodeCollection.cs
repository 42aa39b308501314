using System;
using System.Collections;
using System.Collections.Generic;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime;

namespace MelmeNix.Runtime.ComponentImplementation.Project {
	
	/// <summary>
	/// Read-only view over topology nodes keyed by node ID. Indexed access follows a key order
	/// captured the first time an index is read, and that order is kept for the life of the
	/// instance.
	/// </summary>
	internal sealed class TopologyNodeCollection : IEnumerable<ITopologyNode>, ITopologyNodeCollection {


		#region Fields

		/// <summary>
		/// Stores the collection of nodes. 
		/// </summary>
		private readonly IDictionary<string, IDtmRuntimeTopologyNode> nodes;

		/// <summary>
		/// A set of all node identifiers in this collection.
		/// </summary>
		private string[] keys;

		#endregion


		#region Constructors

		/// <summary>
		/// Creates a new instance of the topology node collection.
		/// </summary>
		internal TopologyNodeCollection()
			: this(new Dictionary<string, IDtmRuntimeTopologyNode>()) { }

		/// <summary>
		/// Creates a new instance of the topology node collection filled
		/// with the supplied nodes.
		/// </summary>
		internal TopologyNodeCollection(IEnumerable<IDtmRuntimeTopologyNode> nodes)
			: this() {
			if (nodes == null) {
                throw new ArgumentNullException(Resources.FrameProjectResources.TopologyNodeCollection005);
			}

			// A null node throws before its ID is read. A duplicate NodeID makes Dictionary.Add
			// throw, so every ID in the source must be unique.
			foreach (IDtmRuntimeTopologyNode node in nodes) {
				this.nodes.Add(node.NodeID, node);
			}
		}

		/// <summary>
		/// Creates a new instance of the topology node collection. The supplied
		/// dictionary becomes the backing store. No new copy is made.
		/// </summary>
		internal TopologyNodeCollection(IDictionary<string, IDtmRuntimeTopologyNode> nodes) {
			if (nodes == null) {
                throw new ArgumentNullException(Resources.FrameProjectResources.TopologyNodeCollection005);
			}

			// The dictionary is shared, not copied, so changes made through another reference show
			// up in this collection.
			this.nodes = nodes;
			this.keys = null;
		}

		/// <summary>
		/// Creates a new instance of the topology node collection.
		/// </summary>
		internal TopologyNodeCollection(IEnumerable<string> nodeIDs, IDictionary<string, IDtmRuntimeTopologyNode> nodesSuperset) : this() {
			if (nodeIDs == null) {
                throw new ArgumentNullException(Resources.FrameProjectResources.TopologyNodeCollection006);
			}

			if (nodesSuperset == null) {
                throw new ArgumentNullException(Resources.FrameProjectResources.TopologyNodeCollection007);
			}

			// IDs that are missing from the superset are skipped without error. Repeated IDs are
			// added once, so the IDs {"a","a","x"} against a superset holding only "a" give a
			// count of 1.
			foreach (string nodeID in nodeIDs) {
				if (nodesSuperset.ContainsKey(nodeID) && !this.nodes.ContainsKey(nodeID)) {
					IDtmRuntimeTopologyNode candidate = nodesSuperset[nodeID];
					this.nodes.Add(nodeID, candidate);
				}
			}
		}

		#endregion


		#region ITopologyNodeCollection Members

		/// <summary>
		/// Gets the node by id.
		/// </summary>
		ITopologyNode ITopologyNodeCollection.this[string nodeID] {
			get {
				if (nodeID == null) {
                    throw new ArgumentNullException(Resources.FrameProjectResources.TopologyNodeCollection008);
				}

				if (!this.nodes.ContainsKey(nodeID)) {
                    throw new ArgumentOutOfRangeException(Resources.FrameProjectResources.TopologyNodeCollection009);
				}

				return (IDtmRuntimeTopologyNode)this.nodes[nodeID];
			}
		}

		/// <summary>
		/// Gets node by index in collection.
		/// </summary>
		ITopologyNode ITopologyNodeCollection.this[int index] {
			get {
				ICollection<string> nodeKeys = this.nodes.Keys;
				int nodeKeysCount = nodeKeys.Count;
				if (index < 0 || index >= nodeKeysCount) {
                    throw new ArgumentOutOfRangeException(Resources.FrameProjectResources.TopologyNodeCollection010);
				}

				// The key snapshot is built only once and kept. If the backing dictionary changes
				// later, index positions still follow the old order.
				if (this.keys == null) {
					this.keys = new string[nodeKeysCount];
					nodeKeys.CopyTo(this.keys, 0);
				}

				// This catches a snapshot key that has since been removed from the backing
				// dictionary. Keys added after the snapshot cannot be reached by index.
				if (!this.nodes.ContainsKey(this.keys[index])) {
                    throw new ArgumentOutOfRangeException(Resources.FrameProjectResources.TopologyNodeCollection011);
				}

				return (IDtmRuntimeTopologyNode)this.nodes[this.keys[index]];
			}
		}

		/// <summary>
		/// Gets number of elements in collection.
		/// </summary>
		int ITopologyNodeCollection.Count() {
			return this.nodes.Count;
		}

		/// <summary>
		/// Gets index of specific node id.
		/// </summary>
		int ITopologyNodeCollection.IndexOf(string nodeID) {
			if (nodeID == null) {
                throw new ArgumentNullException(Resources.FrameProjectResources.TopologyNodeCollection008);
			}

			// IndexOf builds a temporary snapshot only when none exists, then drops it. A snapshot
			// that already existed is used and kept, so IndexOf agrees with the int indexer.
			bool holdKeys = this.keys == null;
			int index;
			if (this.keys == null) {
				ICollection<string> nodeKeys = this.nodes.Keys;
				int nodeKeysCount = nodeKeys.Count;
				this.keys = new string[nodeKeysCount];
				nodeKeys.CopyTo(this.keys, 0);
			}

			// Returns -1 when the ID is absent, as Array.IndexOf does.
			index = Array.IndexOf(this.keys, nodeID);
			if (holdKeys) {
				this.keys = null;	// So we don't have side effects
			}
			return index;
		}

		/// <summary>
		/// Determines if node id is in collection.
		/// </summary>
		bool ITopologyNodeCollection.Contains(string nodeID) {
			if (nodeID == null) {
                throw new ArgumentNullException(Resources.FrameProjectResources.TopologyNodeCollection008);
			}

			return (this.nodes.ContainsKey(nodeID));
		}

		#endregion


		#region IEnumerable Members

		IEnumerator IEnumerable.GetEnumerator() {
			return this.nodes.Values.GetEnumerator();
		}

		#endregion


		#region IEnumerable<ITopologyNode> Members

		/// <summary>
		/// Enumeration follows the dictionary's own value order, which need not match the cached
		/// index order.
		/// </summary>
		public IEnumerator<ITopologyNode> GetEnumerator() {
			return this.nodes.Values.GetEnumerator();
		}

		#endregion
	}
}
