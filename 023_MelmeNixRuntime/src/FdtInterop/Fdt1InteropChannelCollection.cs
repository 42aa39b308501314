/*
 * Adapts a list of FDT channels to the COM IFdtChannelCollection interface. The constructor copies
 * the channels into an internal list, and every member reads from that list: Count returns its
 * size, both enumerators walk it, and the indexer looks a channel up either by string id or by a
 * 1-based integer position. The indexer returns null for a null key, an unsupported key type, an
 * unknown id or an out-of-range position.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using Ralronex.Fdt100;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;

    #region interface QueryInterface

    // Possible QueryInterface provide-requests:
    //
    // IFdtEvents
    // IFdtCommunication
    // IFdtDTMInfo
    //
    // IFdtTopology + IFdtTopologyScan
    // IFdtTopology2 +IFdtContainerExtPrepareForReset

    // IFdtChannel
    //
    // IFdtChannelCollection

    // Callable methods:
    //
    // IFdtChannelCollection.Count
    // IFdtChannelCollection.Item(ref object pvarIndex)
    // IFdtChannelCollection.System.Collections.IEnumerable.GetEnumerator() 

    #endregion interface QueryInterface

    internal partial class Fdt1InteropChannelCollection : IFdtChannelCollection, IEnumerable
    {
        public Fdt1InteropChannelCollection(IEnumerable<IFdtChannel> fdtChannels)
        {
            // Copies the sequence, so later changes to the caller's collection do not alter this
            // one.
            this._fdtChannels = new List<IFdtChannel>(fdtChannels);
        }

        IEnumerator IEnumerable.GetEnumerator() // PRQA S 3671
        {
            return this._fdtChannels.GetEnumerator();
        }

        IFdtChannel IFdtChannelCollection.get_Item(ref object pvarIndex) 
        {
            if (pvarIndex == null) return null;

            if (pvarIndex is string)
            {
                string id = pvarIndex.ToString();
                // Each channel must be an Fdt1InteropProcessChannel for this cast; no matching id
                // yields null.
                IFdtChannel result = _fdtChannels.FirstOrDefault(it => ((Fdt1InteropProcessChannel)it).Id == id);
                return result;
            }
            else
            {
                var index = -1;
                
                if (pvarIndex is System.IntPtr )  index = ((System.IntPtr) pvarIndex).ToInt32();
                if (pvarIndex is short || pvarIndex is ushort || pvarIndex is int|| pvarIndex is uint)
                    index = System.Convert.ToInt32(pvarIndex);

                // An int of -1 is rejected here too.
                if (index == -1)  return null; // wrong datatype

                // Converts from 1-based to 0-based: 1 selects the first channel, and 0 becomes -1
                // and is rejected below.
                index--;

                // With 3 channels, positions 1 to 3 succeed, while 4 becomes 3 and returns null.
                if (index < 0 || index >= _fdtChannels.Count)  
                    return null;

                return _fdtChannels[index];
            }
        }

        int IFdtChannelCollection.Count
        {
            get { return _fdtChannels.Count; }
        }

        IEnumerator IFdtChannelCollection.GetEnumerator()
        {
            return ((IEnumerable)this).GetEnumerator();
        }
    }
}
