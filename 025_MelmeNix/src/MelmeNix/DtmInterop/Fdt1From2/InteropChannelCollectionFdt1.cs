/*
 * Presents a fixed list of FDT 1 channels through the COM-style IFdtChannelCollection, which takes
 * either a string id or a 1-based number as its index. Both enumerators walk the same internal
 * list. A lookup that finds nothing returns null instead of throwing.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Ralronex.Fdt100;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>
    /// Fdt1 collection of channels
    /// </summary>
    internal class InteropChannelCollectionFdt1 : IFdtChannelCollection, IEnumerable
    {
        private List<IFdtChannel> items;

        /// <summary>
        /// Constructor
        /// </summary>
        public InteropChannelCollectionFdt1(IEnumerable<IFdtChannel> channels)
        {
            // Copies the sequence, so later changes to the source do not affect the collection; a
            // null argument throws ArgumentNullException.
            items = new List<IFdtChannel>(channels);
        }

        #region IEnumerable implementation

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }

        #endregion

        #region IFdtChannelCollection implementation

        IFdtChannel IFdtChannelCollection.get_Item(ref object item)
        {
            if (item == null)
            {
                return null;
            }
            else if (item is string)
            {
                string id = item.ToString();
                // Each item is cast to InteropProcessChannelFdt1 so its Id can be compared, and
                // the first match or null is returned.
                return items.FirstOrDefault(i => (((InteropProcessChannelFdt1)i).Id == id));
            }
            else
            {
                // -1 marks an unsupported index type, such as a long or a double, which leads to
                // null.
                int itemId = -1;
                if (item is IntPtr)
                {
                    itemId = ((IntPtr)item).ToInt32();
                }
                else if ((item is Int16) || (item is UInt16) || (item is Int32) || (item is UInt32))
                {
                    // A UInt32 above Int32.MaxValue makes Convert.ToInt32 throw OverflowException.
                    itemId = Convert.ToInt32(item);
                }
                if (itemId == -1)
                {
                    return null;
                }
                // Example: index 1 maps to list position 0. Index 0 becomes -1, and Count + 1
                // becomes Count; the range check below returns null for both.
                itemId--; // in FDT1 items in collections are 1-based
                if ((itemId < 0) || (itemId >= items.Count))
                {
                    return null;
                }

                return items[itemId];
            }
        }

        int IFdtChannelCollection.Count => items.Count;

        /// <summary>
        /// Routes through the explicit IEnumerable implementation so that both interfaces share one
        /// enumerator.
        /// </summary>
        IEnumerator IFdtChannelCollection.GetEnumerator()
        {
            return ((IEnumerable)this).GetEnumerator();
        }

        #endregion
    }
}
