// Stand-in for the FDT 2 common components: the list type of the FDT data types.
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [CollectionDataContract(Namespace = "http://fdt.org/Fdt")]
    public class FdtList<T> : List<T>
    {
        public FdtList()
        {
        }

        public FdtList(IEnumerable<T> collection) : base(collection)
        {
        }

        /// <summary>The list without null entries, or null when nothing is left (FDT leaves empty lists out).</summary>
        public FdtList<T> GetValidList()
        {
            var valid = new FdtList<T>(this.FindAll(i => i != null));
            return valid.Count > 0 ? valid : null;
        }

        /// <summary>FDT 3: a list of the given items.</summary>
        public FdtList(params T[] items) : base(items)
        {
        }
    }
}
