/*
 * Enumerable set of topology nodes that can be looked up by node ID or by position, with IndexOf
 * linking the two.
 */
using System.Collections.Generic;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A collection of topology nodes.
    /// </summary>
    public interface ITopologyNodeCollection : IEnumerable<ITopologyNode>
    {
        ITopologyNode this[string nodeId] { get; }
        ITopologyNode this[int index] { get; }
        int Count();
        int IndexOf(string nodeId);
        bool Contains(string nodeId);
    }
}
