#region Using Directives

using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

using Fdt;
using Fdt.Dtm.Network;

#endregion

namespace MelmeNix.Runtime.Fdt2Runtime {
    /// <summary>
    ///   This class is used to iterate over the NetworkDataInfo and manipulate the NetworkData that found
    /// </summary>
    internal class NetworkDataIterator {
        /// <summary>
        ///   Checks for changes in the network data item.
        /// </summary>
        /// <param name="networkDataInfo">The network data info.</param>
        /// <param name="networkData">The network data.</param>
        /// <returns>Returns a boolean value if a NetworkData is found else returns null</returns>
        public static bool? CheckForChanges(NetworkDataInfo networkDataInfo, NetworkData networkData) {
            if (networkDataInfo == null)
                throw new ArgumentNullException(@"networkDataInfo");
            if (networkData == null)
                throw new ArgumentNullException(@"networkData");
            return CheckForChanges(networkDataInfo.NetworkDataItems, networkData);
        }

        /// <summary>
        ///   Checks for changes in the network data item.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="networkData">The network data.</param>
        /// <returns>Returns a boolean value if a NetworkData is found else returns null</returns>
        public static bool? CheckForChanges(FdtList<NetworkDataItem> items, NetworkData networkData) {
            if (items == null)
                return null;
            // Only a direct child whose Id matches is compared here; nested groups are searched
            // afterwards, so a match at this level wins over one deeper down.
            var networkDataItem = items.FirstOrDefault(it => it is NetworkData && ((NetworkData) it).Id == networkData.Id)
                                  as NetworkData;
            if (networkDataItem != null)
                return !GenericCompare(networkDataItem, networkData);
            // Groups are searched depth first in list order, and the first group that yields a
            // non-null answer decides the result, even when that answer is false.
            var groups = items.OfType<NetworkDataGroup>();
            foreach (var group in groups) {
                bool? hasChanged = CheckForChanges(group.NetworkDataItems, networkData);
                if (hasChanged != null)
                    return hasChanged;
            }
            // Null means no entry with this Id exists anywhere in the tree, which differs from
            // false (found and unchanged in every public property).
            return null;
        }

        /// <summary>
        ///   Replaces the network data.
        /// </summary>
        /// <param name="networkDataInfo">The network data info.</param>
        /// <param name="networkData">The network data.</param>
        /// <returns></returns>
        public static bool ReplaceNetworkData(NetworkDataInfo networkDataInfo, NetworkData networkData) {
            if (networkDataInfo == null)
                throw new ArgumentNullException(@"networkDataInfo");
            if (networkData == null)
                throw new ArgumentNullException(@"networkData");
            return ReplaceNetworkData(networkDataInfo.NetworkDataItems, networkData);
        }

        /// <summary>
        ///   Replaces the network data.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="networkData">The network data.</param>
        /// <returns></returns>
        private static bool ReplaceNetworkData(FdtList<NetworkDataItem> items, NetworkData networkData) {
            if (items == null)
                return false;
            var networkDataItem =
                items.FirstOrDefault(it => it is NetworkData && ((NetworkData) it).Id == networkData.Id);
            if (networkDataItem != null) {
                // The old entry is removed and the new one appended, so the replaced item moves to
                // the end of its list rather than keeping its position.
                items.Remove(networkDataItem);
                items.Add(networkData);
                return true;
            }
            // find in children
            return items.OfType<NetworkDataGroup>().Any(group => ReplaceNetworkData(group.NetworkDataItems, networkData));
        }

        /// <summary>
        ///   Generics the compare the both objects.
        /// </summary>
        /// <param name="a">A.</param>
        /// <param name="b">The b.</param>
        /// <returns>A Boolean</returns>
        private static bool GenericCompare(object a, object b) {
            if (a == null && b == null)
                return true;
            if (a == null || b == null)
                return false;
            Type t = a.GetType();
            // Objects of different runtime types count as changed, even when all their shared
            // properties match.
            if (t != b.GetType())
                return false;
            // Value types and strings use Equals; every other type, collections included, is
            // compared only through its public instance properties.
            if (t.IsValueType || t == typeof(string))
                return a.Equals(b);
            var properties = t.GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
            foreach (var p in properties) {
                MethodInfo getter = p.GetGetMethod();
                // Indexed properties would make this call throw, because no index arguments are
                // passed, and a cycle of references between objects would recurse without end.
                object aValue = getter.Invoke(a, null);
                object bValue = getter.Invoke(b, null);
                if (!GenericCompare(aValue, bValue))
                    return false;
            }
            return true;
        }
    }
}
