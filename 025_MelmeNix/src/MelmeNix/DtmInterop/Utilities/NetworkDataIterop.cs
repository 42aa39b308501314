using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using Fdt.Dtm.Network;

namespace MelmeNix.DtmInterop.Utilities
{
    /// <summary>
    /// Network data items of a DTM's parameters as the interop between FDT 1.2 and FDT 2 DTMs compares and replaces them
    /// (an item is identified by its id; two items are the same when their data contract content is).
    /// </summary>
    internal static class NetworkDataIterop
    {
        /// <summary>True when the network data differs from the item with the same id (or no such item exists).</summary>
        internal static bool CheckForChanges(NetworkDataInfo currentNetworkDataInfo, NetworkData networkData)
        {
            NetworkDataItem current = currentNetworkDataInfo?.NetworkDataItems?.FirstOrDefault(item => item.Id == networkData.Id);
            return current == null || !Serialize(current).SequenceEqual(Serialize(networkData));
        }

        /// <summary>Replaces the item with the network data's id by the network data; false when there is none.</summary>
        internal static bool ReplaceNetworkData(NetworkDataInfo networkDataInfo, NetworkData networkData)
        {
            var items = networkDataInfo?.NetworkDataItems;
            int index = items == null ? -1 : items.FindIndex(item => item.Id == networkData.Id);
            if (index < 0)
            {
                return false;
            }

            items[index] = networkData;
            return true;
        }

        private static byte[] Serialize(NetworkDataItem item)
        {
            using (var stream = new MemoryStream())
            {
                new DataContractSerializer(typeof(NetworkDataItem), new[] { item.GetType() }).WriteObject(stream, item);
                return stream.ToArray();
            }
        }
    }
}
