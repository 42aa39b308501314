/*
 * Exposes a fixed list of channels through the IFdtChannelCollection interface. The list is copied
 * once at construction. The indexer accepts either a string channel id or a one-based numeric
 * position.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Ralronex.Fdt100;

namespace MelmeNix.Runtime.FdtInterop
{
    internal partial class Fdt1InteropChannelCollection : IFdtChannelCollection, IEnumerable
    {
        public Fdt1InteropChannelCollection(IEnumerable<IFdtChannel> fdtChannels)
        {
            // The sequence is copied, so later changes to the source do not affect this
            // collection.
            _fdtChannels = new List<IFdtChannel>(fdtChannels);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return _fdtChannels.GetEnumerator();
        }

        /// <summary>
        /// Returns null instead of throwing for a null key, an unknown id, an unsupported key type
        /// or an out-of-range position.
        /// </summary>
        IFdtChannel IFdtChannelCollection.get_Item(ref object pvarIndex)
        {
            if (pvarIndex == null)
            {
                return null;
            }

            if (pvarIndex is string)
            {
                string id = pvarIndex.ToString();
                // Each element is cast to Fdt1InteropProcessChannel to read its Id, and the first
                // match wins.
                IFdtChannel channel = _fdtChannels.FirstOrDefault(it => ((Fdt1InteropProcessChannel) it).Id == id);
                return channel;
            }
            // The value -1 marks an unusable key; key types other than IntPtr, short, ushort, int
            // or uint leave it unchanged.
            int num = -1;
            if (pvarIndex is IntPtr)
            {
                num = ((IntPtr) pvarIndex).ToInt32();
            }
            else if (pvarIndex is short || pvarIndex is ushort || pvarIndex is int || pvarIndex is uint)
            {
                num = Convert.ToInt32(pvarIndex);
            }
            if (num == -1)
            {
                return null;
            }
            // Positions are one-based: a key of 1 reads element 0, while 0 becomes -1 and returns
            // null.
            num -= 1;
            if (num < 0 || num >= _fdtChannels.Count)
            {
                return null;
            }
            IFdtChannel result = _fdtChannels[num];
            return result;
        }


        int IFdtChannelCollection.Count
        {
            get { return _fdtChannels.Count; }
        }


        /// <summary>
        /// Delegates to the non-generic enumerator, so both interfaces walk the same list.
        /// </summary>
        IEnumerator IFdtChannelCollection.GetEnumerator()
        {
            return ((IEnumerable) this).GetEnumerator();
        }
    }
}
