/*
 * Persistent data of one topology node: its id, its parent and child node ids, and a settable node
 * type.
 */
using System;

namespace MelmeNix.Runtime.Data
{
    internal interface ITopologyNodeData : ILockable, IFlushable, ICustomizable, System.IDisposable
    {
        string NodeId { get;  }
        NodeIdList ParentNodes { get; }
        NodeIdList ChildNodes { get; }

        TopologyNodeType Type { get; set; }
	}
}
