using System.Collections.Generic;
using System.Linq;
using Fdt;

namespace MelmeNix.Runtime.Utilities.Fdt2
{
    /// <summary>
    /// Helpers for the FDT data types that the core shares with the FDT 2 runtime and its interop (the FDT 2 data types
    /// are those of FDT 3, see <see cref="Fdt3.Fdt3DatatypeHelper"/>).
    /// </summary>
    public static class Fdt2DatatypeHelper
    {
        /// <summary>The protocols of <paramref name="supported"/> that <paramref name="required"/> asks for.</summary>
        public static IReadOnlyCollection<BusProtocol> GetMatches(this IEnumerable<BusProtocol> supported, IEnumerable<BusProtocol> required)
        {
            return Fdt3.Fdt3DatatypeHelper.GetMatches(supported, required);
        }

        /// <summary>The list without null entries, or null when nothing is left (FDT lists are left out when empty).</summary>
        public static FdtList<T> GetValidList<T>(FdtList<T> list) where T : class
        {
            return Fdt3.Fdt3DatatypeHelper.GetValidList(list);
        }

        /// <summary>The protocol of an FDT bus category.</summary>
        public static BusProtocol ToBusProtocol(this BusCategory busCategory)
        {
            return Fdt3.Fdt3DatatypeHelper.ToBusProtocol(busCategory);
        }

        /// <summary>The protocols of FDT bus categories (each once).</summary>
        public static IReadOnlyCollection<BusProtocol> ToBusProtocolCollection(this IEnumerable<BusCategory> busCategories)
        {
            return Fdt3.Fdt3DatatypeHelper.ToBusProtocolCollection(busCategories);
        }

        /// <summary>FDT bus categories of the given type for protocols (by default the preferred ones).</summary>
        public static FdtList<BusCategory> ToBusCategoryList(this IEnumerable<BusProtocol> protocols, BusCategory.CategoryType categoryType = BusCategory.CategoryType.Preferred)
        {
            return Fdt3.Fdt3DatatypeHelper.ToBusCategoryList(protocols, categoryType);
        }

        /// <summary>The FDT assembly info (name, path, public key token) of a loaded assembly.</summary>
        public static Fdt.Deployment.AssemblyInfo CreateAssemblyInfo(System.Reflection.Assembly assembly)
        {
            return Fdt3.Fdt3DatatypeHelper.CreateAssemblyInfo(assembly);
        }

        /// <summary>The ids of item references (the form the child DTM events carry them in).</summary>
        public static string[] ToStringArray(FdtList<IdReference> references)
        {
            return references == null ? new string[0] : references.Where(r => r != null).Select(r => r.Id).ToArray();
        }

        /// <summary>Item references of ids (null for none).</summary>
        public static FdtList<IdReference> ToIdReferenceList(IEnumerable<string> ids)
        {
            return ids == null ? null : GetValidList(new FdtList<IdReference>(ids.Select(id => new IdReference { Id = id })));
        }
    }
}
