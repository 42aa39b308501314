/*
 * Keeps node ids in order inside a list supplied by the caller, which it wraps rather than copies,
 * so every change lands in that list; Clone hands out a read-only snapshot instead.
 */
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Collections.ObjectModel;

namespace MelmeNix.Runtime.Data
{
    /// <summary>
    /// Manages an ordered list of node ids.
    /// </summary>
    internal class NodeIdList
    {
        private readonly IList<string> _internalList;

        internal NodeIdList(IList<string> internalList)
        {
            _internalList = internalList;
        }

        #region Methods
        internal void Add(string id)
        {
            _internalList.Add(id);
        }

        internal void Insert(string id, string predecessor)
        {
            // An empty predecessor puts id first; otherwise it goes right after the predecessor,
            // and an unknown predecessor gives -1 + 1 = 0, also the front.
            int index = string.IsNullOrEmpty(predecessor) ? 0 : _internalList.IndexOf(predecessor) + 1;
            _internalList.Insert(index, id);
        }

        internal void Remove(string id)
        {
            _internalList.Remove(id);
        }

        internal int IndexOf(string id)
        {
            return _internalList.IndexOf(id);
        }

        internal void Reposition(string id, string predecessor)
        {
            // Removing first means the predecessor's index is taken from the list without id.
            _internalList.Remove(id);
            Insert(id, predecessor);
        }

        internal ReadOnlyCollection<string> Clone()
        {
            List<string> clonedList = new List<string>(_internalList);
            return clonedList.AsReadOnly();
        }

        #endregion //Methods
    }
}
