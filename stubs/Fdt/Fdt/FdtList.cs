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
    }
}
