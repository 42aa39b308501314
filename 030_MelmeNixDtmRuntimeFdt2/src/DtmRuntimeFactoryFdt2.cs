using Fdt.ClrExtension;
using Fdt.Frame;
using MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager;
using MelmeNix.DtmRuntime.Fdt2.Frame.Proxies;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Utilities.Fdt2;
using MelmeNix.Runtime;
using MelmeNix.DtmRuntime.Fdt2.Registration;

using System;
using System.ComponentModel;
using FdtAspects = MelmeNix.Runtime;
using FdtDatatype = Fdt.Dtm;
using Fdt.Dtm;
using Fdt;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Factory for creating FDT 2 instances.
    /// 
    /// Instances of this class are technical plugins for the Container.
    /// </summary>
    public class DtmRuntimeFactoryFdt2 : IDtmRuntimeFactoryFdt2, IDtmRuntimeFactoryFrameScope
    {
        #region Ctors
        /// <summary>
        /// Default constructor (usually invoked by the .NET runtime to create object). 
        /// Used by .NET ClassExtensionLibrary loading mechanisms.
        /// </summary>
        public DtmRuntimeFactoryFdt2()
        {
        }
        #endregion

        #region Properties

        // FDT versions that the concrete factory supports
        public int SupportedFdtVersion => 2;

        #endregion

        #region Interface Methods

        #region IDtmRuntimeFactory
        /// <summary>
        /// Called by container early in initialization. Factory implementations must Bind(concrete type, interface type) into the IOC container.
        /// </summary>
        public void RegisterDtmRuntimeTypes(FdtAspects.IBaseAspects baseAspects)
        {
            // The IOC container is read from baseAspects, so a null baseAspects must be rejected
            // before any registration happens.
            if (baseAspects == null)
            {
                throw new ArgumentNullException(nameof(baseAspects));
            }
            var iocContainer = baseAspects.IocContainer;

            // Bind this instance of factory into the IOC container
            if (!iocContainer.IsRegistered<IDtmRuntimeFactoryFdt2>())
            {
                iocContainer.RegisterInstance<IDtmRuntimeFactoryFdt2>(this, false);
            }

            // Bind ClrExtensionManager into the IOC container
            if (!iocContainer.IsRegistered<IClrExtensionManager>())
            {
                // These are registered by type, not by instance, so the IOC container constructs
                // them when they are resolved.
                iocContainer.RegisterType(typeof(IClrExtensionManager), typeof(ClrExtensionManager.ClrExtensionManager));
            }

            // Bind FdtRegistryReader into the IOC container
            if (!iocContainer.IsRegistered<IFdtRegistryReaderFdt2>())
            {
                iocContainer.RegisterType(typeof(IFdtRegistryReaderFdt2), typeof(Registration.FdtRegistryReaderFdt2));
            }

            // Bind StaticFunctionManager into the IOC container
            if (!iocContainer.IsRegistered<IStaticFunctionManagerFdt2>())
            {
                iocContainer.RegisterType(typeof(IStaticFunctionManagerFdt2), typeof(StaticFunctionManagerFdt2));
            }
        }

        public IDtmProxy CreateDtmProxy(IDtmContainerFdt2 fdt2DtmContainer, Guid ownerDtmSystemTag)
        {
            return InternalFactoryFdt2.CreateDtmProxy(fdt2DtmContainer, ownerDtmSystemTag);
        }

        /// <summary>
        /// Builds a result array the same size as the input, one entry per row. An empty input
        /// array gives an empty result.
        /// </summary>
        public FdtAspects.IUiManifestEntryFdt2[] CreateUiManifestInfos(FdtAspects.DTMCatalogDataset.UiManifestRow[] rows)
        {
            if (rows == null)
            {
                throw new ArgumentNullException(nameof(rows));
            }

            var uiManifestInfos = new FdtAspects.IUiManifestEntryFdt2[rows.Length];
            for (int i = 0; i < rows.Length; i++)
            {
                uiManifestInfos[i] = new UiManifestEntryFdt2(rows[i]);
            }

            return uiManifestInfos;
        }

        public ICustomBusAddressProviderFdt2 CreateCustomBusAddressProvider(ICustomBusAddressProviderFdt2 externalAddressProvider)
        {
            return new CustomBusAddressProviderFdt2(externalAddressProvider);
        }

        public IDtmRuntimeCatalog CreateRuntimeCatalog(IBaseAspects baseAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset dataset)
        {
            return new DtmCatalogFdt2(baseAspects, dtmCatalog, dataset);
        }

        /// <summary>
        /// Creates instance implementing the ICatalogVerifier interface that verifies validity of contained packages
        /// and contained internal consistency.
        /// </summary>
        /// <returns></returns>
        public ICatalogVerifier CreateCatalogVerifier(IBaseAspects baseAspects)
        {
            return new CatalogVerifierFdt2(baseAspects);
        }

        /// <summary>
        /// Delegates identifier construction to TypeInfoProviderFdt2, which keeps identifiers
        /// consistent with the type info providers that it creates.
        /// </summary>
        public String BuildDeviceTypeIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null)
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));

            return TypeInfoProviderFdt2.BuildIdentifier(deviceTypeInfoEntry);
        }

        /// <summary>
        /// Creates a the type info provider.
        /// </summary>
        /// <param name="deviceTypeInfoEntry"></param>
        /// <returns></returns>
        public ITypeInfoProvider CreateTypeInfoProvider(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null) throw new ArgumentNullException(nameof(deviceTypeInfoEntry));

            // Forward to the new function
            return InternalFactoryFdt2.CreateTypeInfoProvider(deviceTypeInfoEntry);
        }

        /// <summary>
        /// Re-creates the typeinfo provider from the data . Throws Exception if failed
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public ITypeInfoProvider DeserializeTypeInfoProvider(Byte[] data, int fdtMajorVersion)
        {
            // fdtMajorVersion is not used here, and the data is always treated as FDT 2.
            if (data == null) throw new ArgumentNullException(nameof(data));

            // Forward to the new function
            return TypeInfoProviderFdt2.TryDeserialize(data);
        }

        /// <summary>
        /// No null check is made here, so the arguments are passed straight to the entry
        /// constructor.
        /// </summary>
        public IDeviceIdentificationEntry CreateDeviceIdentificationEntry(IDtmCatalogData dtmCatalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow)
        {
            return new DeviceIdentificationEntryFdt2(dtmCatalogData, deviceIdentificationRow);
        }

        /// <summary>
        /// Create the runtime factory for Functions in FrameScope.
        /// There are no Package/DefaultPackage currently in FDT2.x.
        /// The factory is for the whole catalog scope.
        /// </summary>
        /// <param name="baseAspects">Base aspects needed</param>
        /// <param name="runtimeFrame">Runtime Frame</param>
        /// <returns>The factory for Frame functions</returns>
        public IDtmRuntimeFactoryFrameScope CreateFrameScopeFactory(IBaseAspects baseAspects, IDtmRuntimeFrame runtimeFrame)
        {
            // FDT 2 has no package scoping, so this factory serves as its own frame-scope factory
            // for the whole catalog.
            return this;
        }

        public IDtmRuntimeFactoryProjectScope CreateProjectScopeFactory(IBaseAspects baseAspects, IDtmRuntimeProject runtimeProject)
        {
            return new DtmRuntimeFactoryProjectScopeFdt2(baseAspects, runtimeProject);
        }

        #endregion IDtmRuntimeFactory

        #region IDtmRuntimeFactoryFdt2

        /// <summary>
        /// oldProvider is optional and is passed through unchanged. The internal factory decides
        /// how to use it.
        /// </summary>
        public ITypeInfoProviderFdt2 CreateTypeInfoProvider(TypeInfo fdt2TypeInfo, ITypeInfoProviderFdt2 oldProvider = null)
        {
            return InternalFactoryFdt2.CreateTypeInfoProvider(fdt2TypeInfo, oldProvider);
        }

        public IProtocolManifestReaderFdt2 CreateProtocolManifestReader(IRuntimeFrame runtimeFrame)
        {
            // The frame is cast to IBaseAspects. A frame that does not implement it throws
            // InvalidCastException.
            return new ProtocolManifestReaderFdt2((IBaseAspects)runtimeFrame);
        }

        public ISetupManifestReaderFdt2 CreateSetupManifestReader(String folderPath)
        {
            return new FileSystemSetupManifestReaderFdt2(folderPath);
        }

        #endregion IDtmRuntimeFactoryFdt2

        #endregion
    }
}
