using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm;

namespace MelmeNix.Runtime.Utilities.Fdt3
{
    /// <summary>
    /// Helpers for the FDT data types that the core shares with the FDT 3 runtime.
    /// </summary>
    public static class Fdt3DatatypeHelper
    {
        /// <summary>The protocols of <paramref name="supported"/> that <paramref name="required"/> asks for.</summary>
        public static IReadOnlyCollection<BusProtocol> GetMatches(IEnumerable<BusProtocol> supported, IEnumerable<BusProtocol> required)
        {
            if (supported == null || required == null)
            {
                return new List<BusProtocol>().AsReadOnly();
            }

            var requiredIds = new HashSet<Guid>(required.Select(r => r.ProtocolId));
            return supported.Where(s => requiredIds.Contains(s.ProtocolId)).ToList().AsReadOnly();
        }

        /// <summary>
        /// Level of a DTM category in a topology: communication DTMs on top, then gateways, devices, modules, blocks.
        /// A DTM can only be the child of a DTM of a lower level (or of a gateway on its own level).
        /// </summary>
        public static int ToDtmLevel(DtmCategory category)
        {
            switch (category)
            {
                case DtmCategory.Communication:
                case DtmCategory.CommDTM:
                    return 1;
                case DtmCategory.Gateway:
                case DtmCategory.GatewayFunction:
                    return 2;
                case DtmCategory.Module:
                    return 4;
                case DtmCategory.Block:
                    return 5;
                default:
                    return 3;
            }
        }

        /// <summary>The list without null entries, or null when nothing is left (FDT lists are left out when empty).</summary>
        public static FdtList<T> GetValidList<T>(FdtList<T> list) where T : class
        {
            return list?.GetValidList();
        }
    }

    /// <summary>
    /// FDT 3 DTMs come as NuGet packages whose assemblies the runtime loads by name; the cache resolves an
    /// assembly requested in another version from the ones already loaded.
    /// </summary>
    public static class Fdt3NugetAssemblyCache
    {
        private static readonly object Lock = new object();
        private static bool initialized;

        public static void Initialize()
        {
            lock (Lock)
            {
                if (initialized)
                {
                    return;
                }

                AppDomain.CurrentDomain.AssemblyResolve += ResolveLoadedAssembly;
                initialized = true;
            }
        }

        private static System.Reflection.Assembly ResolveLoadedAssembly(object sender, ResolveEventArgs args)
        {
            string name = new System.Reflection.AssemblyName(args.Name).Name;
            return AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == name);
        }
    }
}
