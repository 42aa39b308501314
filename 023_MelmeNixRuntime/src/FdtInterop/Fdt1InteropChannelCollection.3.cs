/*
 * Wraps a copied list of channels as a collection that can be indexed by a channel Id string or by
 * a 1-based integer position. Unknown ids, unsupported index types and out-of-range positions
 * return null instead of throwing.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace MelmeNix.Runtime.FdtInterop {
    internal partial class Fdt1InteropChannelCollection : Ralronex.Fdt100.IFdtChannelCollection, IEnumerable {
        public Fdt1InteropChannelCollection(IEnumerable<Ralronex.Fdt100.IFdtChannel> fdtChannels) {
            // The sequence is copied into a new list, so later changes to the source do not alter
            // this collection.
            _fdtChannels = new List<Ralronex.Fdt100.IFdtChannel>(fdtChannels);
        }

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator() {
            return _fdtChannels.GetEnumerator();
        }

        #endregion

        #region IFdtChannelCollection Members

        Ralronex.Fdt100.IFdtChannel Ralronex.Fdt100.IFdtChannelCollection.get_Item(ref object pvarIndex) {
            if (pvarIndex == null) return null;

            if (pvarIndex is string) {
                string id = pvarIndex.ToString();
                // Returns the first channel whose Id equals the string, or null if none does.
                Ralronex.Fdt100.IFdtChannel result = _fdtChannels.FirstOrDefault(it => ((Fdt1InteropProcessChannel)it).Id == id);
                return result;
            }

            int index = -1;
            if (pvarIndex is System.IntPtr) {
                index = ((System.IntPtr)pvarIndex).ToInt32();
            } else if (pvarIndex is short ||
                       pvarIndex is ushort ||
                       pvarIndex is int ||
                       pvarIndex is uint) {
                index = Convert.ToInt32(pvarIndex);
            }
            // Both an unsupported index type and an explicit value of -1 end here and return null.
            if (index == -1) return null;
            // Comm interface is 1-based but our interop is 0-based
            // we need to do a conversion here to keep it working
            index--;

            // For example, 1 becomes 0 and returns the first channel. 0 becomes -1, and with Count
            // 3 a value of 4 becomes 3; both are rejected here.
            if (index < 0 || index >= _fdtChannels.Count) return null;
            return _fdtChannels[index];
        }

        int Ralronex.Fdt100.IFdtChannelCollection.Count {
            get { return _fdtChannels.Count; }
        }

        IEnumerator Ralronex.Fdt100.IFdtChannelCollection.GetEnumerator() {
            return ((IEnumerable)this).GetEnumerator();
        }

        #endregion
    }
}
