// Stand-in for the FDT 3 interaction manager: loads the assembly a DTM object reference names (relative paths under
// the DTM root path) and creates the referenced class in this process. The real interaction manager also runs each
// DTM on invocation threads and logs the calls; the stand-in calls the objects directly.
using System;
using System.Globalization;
using System.IO;
using System.Reflection;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.InteractionManagement.Configuration;

namespace Fdt.InteractionManagement
{
    public sealed class InteractionManager : IInteractionManager, IDisposable
    {
        public InteractionManager(InteractionManagerConfiguration configuration)
        {
            Configuration = configuration ?? throw new ArgumentNullException(nameof(configuration));
        }

        public InteractionManagerConfiguration Configuration { get; }

        public bool HasGui { get; private set; }

        public void Initialize(bool hasGui)
        {
            HasGui = hasGui;
        }

        public IDtm3 LoadDtm(DtmObjectLoadingInfo loadingInfo)
        {
            return CreateObject<IDtm3>(loadingInfo);
        }

        public IDtmInfoBuilder2 LoadDtmInfoBuilder(DtmObjectLoadingInfo loadingInfo)
        {
            return CreateObject<IDtmInfoBuilder2>(loadingInfo);
        }

        public IStaticFunction2 LoadStaticFunction(DtmObjectLoadingInfo loadingInfo)
        {
            return CreateObject<IStaticFunction2>(loadingInfo);
        }

        public void Dispose()
        {
        }

        /// <summary>
        /// Loads the referenced assembly and creates the referenced class, which must implement <typeparamref name="T"/>.
        /// </summary>
        public static T CreateObject<T>(DtmObjectLoadingInfo loadingInfo) where T : class
        {
            if (loadingInfo == null)
            {
                throw new ArgumentNullException(nameof(loadingInfo));
            }

            DynamicClassReference reference = loadingInfo.DtmObjectRef;
            if (reference == null || reference.AssemblyInfo == null || string.IsNullOrEmpty(reference.ClassName))
            {
                throw new ArgumentException("The loading info names no class.", nameof(loadingInfo));
            }

            Assembly assembly = Assembly.LoadFrom(GetAssemblyFile(loadingInfo.DtmRootPath, reference.AssemblyInfo));
            Type type = assembly.GetType(reference.ClassName, true);
            object instance = Activator.CreateInstance(type);
            T result = instance as T;
            if (result == null)
            {
                throw new InvalidCastException(string.Format(CultureInfo.InvariantCulture, "{0} does not implement {1}.", type.FullName, typeof(T).FullName));
            }

            return result;
        }

        /// <summary>
        /// The assembly file: its folder is the assembly path (absolute, or relative to the DTM root path; none means the
        /// root path itself), its name the assembly name with ".dll".
        /// </summary>
        public static string GetAssemblyFile(string dtmRootPath, AssemblyInfo assemblyInfo)
        {
            string folder = dtmRootPath ?? string.Empty;
            Uri path = assemblyInfo.Path;
            if (path != null)
            {
                folder = path.IsAbsoluteUri ? path.LocalPath : Path.Combine(folder, path.OriginalString);
            }

            string file = Path.Combine(folder, assemblyInfo.Name);
            if (!file.EndsWith(".dll", StringComparison.OrdinalIgnoreCase) && !file.EndsWith(".exe", StringComparison.OrdinalIgnoreCase))
            {
                file += ".dll";
            }

            return Path.GetFullPath(file);
        }
    }
}
