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
        /// <summary>
        /// A document path of a DTM as an absolute URI: a local or UNC path becomes a file URI, a URI stays as it is.
        /// </summary>
        public static string MakeWellFormedUri(string path)
        {
            Uri uri;
            if (Uri.TryCreate(path, UriKind.Absolute, out uri))
            {
                return uri.ToString();
            }

            return new Uri(System.IO.Path.GetFullPath(path)).ToString();
        }

        public static FdtList<T> GetValidList<T>(FdtList<T> list) where T : class
        {
            return list?.GetValidList();
        }

        // ---- used by the FDT 3 runtime (031) ----

        /// <summary>The protocol of an FDT bus category.</summary>
        public static BusProtocol ToBusProtocol(BusCategory busCategory)
        {
            return busCategory == null ? null : new BusProtocol(busCategory.ProtocolId, busCategory.Name);
        }

        /// <summary>The protocols of FDT bus categories (each once).</summary>
        public static IReadOnlyCollection<BusProtocol> ToBusProtocolCollection(this IEnumerable<BusCategory> busCategories)
        {
            return busCategories == null
                ? null
                : busCategories.Where(c => c != null).Select(ToBusProtocol).Distinct().ToList().AsReadOnly();
        }

        /// <summary>FDT bus categories of the given type for protocols.</summary>
        public static FdtList<BusCategory> ToBusCategoryList(this IEnumerable<BusProtocol> protocols, BusCategory.CategoryType categoryType)
        {
            return protocols == null
                ? null
                : new FdtList<BusCategory>(protocols.Where(p => p != null).Select(p => new BusCategory(p.ProtocolId, p.Name, categoryType)));
        }

        /// <summary>The FDT assembly info (name, path, public key token) of a loaded assembly.</summary>
        public static Fdt.Deployment.AssemblyInfo CreateAssemblyInfo(System.Reflection.Assembly assembly)
        {
            var name = assembly.GetName();
            byte[] token = name.GetPublicKeyToken();
            return new Fdt.Deployment.AssemblyInfo
            {
                Name = name.Name,
                Path = new Uri(assembly.Location),
                PublicKeyToken = token == null || token.Length == 0 ? null : BitConverter.ToString(token).Replace("-", string.Empty).ToLowerInvariant(),
            };
        }

        /// <summary>An icon from the bytes of an .ico file (null for none).</summary>
        public static System.Drawing.Icon GetIcon(byte[] iconData)
        {
            if (iconData == null || iconData.Length == 0)
            {
                return null;
            }

            using (var stream = new System.IO.MemoryStream(iconData))
            {
                return new System.Drawing.Icon(stream);
            }
        }

        /// <summary>A bitmap from the bytes of an image file (null for none).</summary>
        public static System.Drawing.Bitmap GetBitmap(byte[] bitmapData)
        {
            if (bitmapData == null || bitmapData.Length == 0)
            {
                return null;
            }

            using (var stream = new System.IO.MemoryStream(bitmapData))
            using (var image = System.Drawing.Image.FromStream(stream))
            {
                return new System.Drawing.Bitmap(image);
            }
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
