using MelmeNix.DtmRuntime;

namespace MelmeNix.Runtime.FdtVersioning
{
    /// <summary>
    /// NullObject implementation of interface IDtmRuntimeFactory. It is used when a specific FDT version shall not be used within a DTMContainer instance.
    /// </summary>
    internal class DtmRuntimeFactoryNullObject : IDtmRuntimeFactory
    {
        private readonly int _fdtVersion;

        public DtmRuntimeFactoryNullObject(int fdtVersion)
        {
            _fdtVersion = fdtVersion;
        }

        /// <summary>
        /// Handed on to the scope placeholders so their exceptions name the disabled version.
        /// </summary>
        public int SupportedFdtVersion
        {
            get
            {
                return _fdtVersion;
            }
        }

        /// <summary>
        /// Intentionally empty: a disabled version registers no runtime types.
        /// </summary>
        public void RegisterDtmRuntimeTypes(IBaseAspects aspects)
        {
        }

        public IDtmRuntimeCatalog CreateRuntimeCatalog(IBaseAspects aspects, IDTMCatalog catalog, DTMCatalogDataset catalogData)
        {
            // Return dummy data (ICatalogVerifier and IDtmRuntimeCatalog are joint together in one class in this case)
            return new DtmRuntimeCatalogNullObject();
        }

        public ICatalogVerifier CreateCatalogVerifier(IBaseAspects aspects)
        {
            // Return dummy data (ICatalogVerifier and IDtmRuntimeCatalog are joint together in one class in this case)
            return new DtmRuntimeCatalogNullObject();
        }

        /// <summary>
        /// The frame-scope placeholder does not implement IDtmRuntimeFactory, which is how the
        /// frame-scope router detects a disabled version.
        /// </summary>
        public IDtmRuntimeFactoryFrameScope CreateFrameScopeFactory(IBaseAspects aspects, IDtmRuntimeFrame frame)
        {
            return new DtmRuntimeFactoryFrameScopeNullObject(SupportedFdtVersion);
        }
        
        public IDtmRuntimeFactoryProjectScope CreateProjectScopeFactory(IBaseAspects aspects, IDtmRuntimeProject project)
        {
            return new DtmRuntimeFactoryProjectScopeNullObject(SupportedFdtVersion);
        }
    }
}
