using System.Collections.Generic;
using System.Linq;
using Fdt;

namespace MelmeNix.Runtime.Utilities.Fdt3
{
    /// <summary>
    /// Helpers for FDT lists the FDT 3 runtime calls as extension methods: conversions between the id references of
    /// changed items and the ids the runtime's child DTM events carry; the valid part of a list. (Not in the first
    /// commit.)
    /// </summary>
    internal static class FdtListExtensions
    {
        /// <summary>The list without null entries, or null when nothing is left.</summary>
        public static FdtList<T> GetValidList<T>(this FdtList<T> list) where T : class
        {
            return Fdt3DatatypeHelper.GetValidList(list);
        }

        public static string[] ToStringArray(this IEnumerable<IdReference> idReferences)
        {
            return idReferences == null ? null : idReferences.Where(r => r != null).Select(r => r.Id).ToArray();
        }

        public static FdtList<IdReference> ToIdReferenceList(this IEnumerable<string> ids)
        {
            return ids == null ? null : new FdtList<IdReference>(ids.Select(id => new IdReference { Id = id }));
        }
    }
}
