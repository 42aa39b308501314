using System;
using System.Linq;
using Fdt.ClrExtension;
using Fdt.Dtm;
using MelmeNix.DtmRuntime.Common;
using MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager;
using MelmeNix.DtmRuntime.Fdt3.Registration;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Factory class providing all FDT 3 specific container objects.
    /// </summary>
    public class DtmRuntimeFactoryFdt3 : IDtmRuntimeFactory, IDtmRuntimeFactoryFdt3, IDtmRuntimeFactoryFrameScope
    {
        private IBaseAspects m_baseAspects;

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmRuntimeFactoryFdt3"/> class.
        /// </summary>
        public DtmRuntimeFactoryFdt3()
        {
            /* just shut up stylecop */
        }

        /// <summary>
        ///     Registers all FDT3.0 RumTime Types
        /// </summary>
        /// <param name="baseAspects">The services container</param>
        public void RegisterDtmRuntimeTypes(IBaseAspects baseAspects)
        {
            // Kept because DeserializeTypeInfoProvider passes it on; that method depends on this
            // registration having run.
            m_baseAspects = baseAspects ?? throw new ArgumentNullException(nameof(baseAspects));

            // Initialized before any type is registered.
            Fdt3NugetAssemblyCache.Initialize();

            var container = baseAspects.IocContainer;

            // Registers only when the service is missing, so an earlier registration of this
            // factory, the extension manager or the registry reader is kept.
            if (!container.IsRegistered<IDtmRuntimeFactoryFdt3>())
            {
                container.RegisterInstance<IDtmRuntimeFactoryFdt3>(this, false);
            }

            if(!container.IsRegistered<IClrExtensionManager>())
            {
                container.RegisterType(typeof(IClrExtensionManager), typeof(ClrExtensionManager.ClrExtensionManager));
            }

            if(!container.IsRegistered<IFdtRegistryReaderFdt3>())
            {
                container.RegisterType(typeof(IFdtRegistryReaderFdt3), typeof(FdtRegistryReaderFdt3));
            }

            // (The frame registered these; without them the CLR extension and the web UIs cannot start)
            if (!container.IsRegistered<IChildProcessManager>())
            {
                container.RegisterInstance<IChildProcessManager>(new ChildProcessManagerFdt3(), true);
            }

            if (!container.IsRegistered<MelmeNix.Runtime.Utilities.ISynchronizationContext>())
            {
                container.RegisterInstance<MelmeNix.Runtime.Utilities.ISynchronizationContext>(new MelmeNix.Runtime.Utilities.SynchronizationContextFdt3(), true);
            }
        }

        /// <summary>
        ///     Creates a <see cref="DtmProxy" />.
        /// </summary>
        /// <param name="dtmContainerFdt3">The <see cref="DtmContainer" />.</param>
        /// <param name="ownerDtmSystemTag">
        ///     The Guid that represents the
        ///     <see cref="DtmContainer.SystemTag" />.
        /// </param>
        /// <returns/>
        /// <exception cref="RuntimeFrameException">The DtmInstnaceId already exists in the DtmProxies list</exception>
        public Fdt.Frame.IDtmProxy CreateDtmProxy(IDtmContainerFdt3 dtmContainerFdt3, Guid ownerDtmSystemTag)
        {
            return InternalFactoryFdt3.CreateDtmProxy(dtmContainerFdt3, ownerDtmSystemTag);
        }

        /// <summary>
        /// Creates an implementation of IUiManifestEntryFdt3 from given UiManifestRow.
        /// </summary>
        /// <param name="rows">A list of UiManifestRows.</param>
        /// <returns>
        /// The <see cref="IUiManifestEntryFdt3" />.
        /// </returns>
        /// <exception cref="ArgumentNullException">rows is null.</exception>
        public IUiManifestEntryFdt3[] CreateUiManifestInfos(DTMCatalogDataset.UiManifestRow[] rows)
        {
            if(rows == null)
            {
                throw new ArgumentNullException(nameof(rows));
            }

            // The result keeps the order of the input rows; an empty input gives an empty array.
            var result = new IUiManifestEntryFdt3[rows.Length];

            for(var i = 0; i < rows.Length; i++)
            {
                result[i] = new UiManifestEntryFdt3(rows[i]);
            }

            return result;
        }

        /// <summary>
        ///     Creates an <see cref="ICustomBusAddressProviderFdt3" />.
        /// </summary>
        /// <param name="externalAddressProvider">The external custom bus address provider implementation.</param>
        /// <returns>The <see cref="ICustomBusAddressProviderFdt3" /></returns>
        public ICustomBusAddressProviderFdt3 CreateCustomBusAddressProvider(ICustomBusAddressProviderFdt3 externalAddressProvider)
        {
            return new CustomBusAddressProviderFdt3(externalAddressProvider);
        }

        /// <summary>
        ///     Supported FDT Version for DtmRuntimeFactoryFdt3.
        /// </summary>
        /// <value>3.</value>
        public int SupportedFdtVersion => 3;

        /// <summary>
        ///     Creates a DTM runtime catalog object.
        /// </summary>
        /// <param name="baseAspects">The BaseAspects object.</param>
        /// <param name="dtmCatalog">The DTM associated device catalog.</param>
        /// <param name="dataset">The DTMCatalogDataset containing all devices.</param>
        /// <returns><see cref="DtmCatalogFdt3"/>An DtmRuntime catalog object.</returns>
        public IDtmRuntimeCatalog CreateRuntimeCatalog(IBaseAspects baseAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset dataset)
        {
            return new DtmCatalogFdt3(baseAspects, dtmCatalog, dataset);
        }

        public ICatalogVerifier CreateCatalogVerifier(IBaseAspects baseAspects)
        {
            return new CatalogVerifierFdt3(baseAspects);
        }

        /// <summary>
        /// Creates the DTM device identifier.
        /// </summary>
        /// <param name="deviceTypeInfoEntry">The device type information entry.</param>
        /// <returns></returns>
        public string BuildDeviceTypeIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if(deviceTypeInfoEntry == null)
            {
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            }

            return TypeInfoProviderFdt3.BuildIdentifier(deviceTypeInfoEntry);
        }

        /// <summary>
        ///     Creates an <see cref="ITypeInfoProvider" /> from an <see cref="IDeviceTypeInfoEntry" />.
        /// </summary>
        /// <param name="deviceTypeInfoEntry">The device type that shuld be initialized.</param>
        /// <returns>The TypeInfoProvider instance</returns>
        public ITypeInfoProvider CreateTypeInfoProvider(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null)
            {
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            }

            return InternalFactoryFdt3.CreateTypeInfoProvider(deviceTypeInfoEntry);
        }

        /// <summary>
        ///     Creates the protocol manifest reader fdt3.
        /// </summary>
        /// <param name="runtimeFrame">The runtime frame.</param>
        /// <returns>The protocol manifest reader</returns>
        public IProtocolManifestReaderFdt3 CreateProtocolManifestReader(IRuntimeFrame runtimeFrame)
        {
            // The runtime frame is cast to IBaseAspects and throws InvalidCastException when it is
            // not one.
            return new ProtocolManifestReaderFdt3((IBaseAspects)runtimeFrame);
        }

        /// <summary>
        ///     Deserializes a type info provider.
        /// </summary>
        /// <param name="data"> The XML containing the type data. </param>
        /// <param name="fdtMajorVersion">Fdt Major Version</param>
        /// <returns>The type info provider</returns>
        public ITypeInfoProvider DeserializeTypeInfoProvider(byte[] data, int fdtMajorVersion)
        {
            if(data == null)
            {
                throw new ArgumentNullException(nameof(data));
            }

            // fdtMajorVersion is not used; data is always read as FDT 3.
            return TypeInfoProviderFdt3.TryDeserialize(data, m_baseAspects);
        }

        /// <summary>
        ///     Creates the device identification entry.
        /// </summary>
        /// <param name="dtmCatalogData">The catalog data.</param>
        /// <param name="deviceIdentificationRow">The device ident tifier row.</param>
        /// <returns>The DeviceIdentificationEntry</returns>
        public IDeviceIdentificationEntry CreateDeviceIdentificationEntry(IDtmCatalogData dtmCatalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow)
        {
            return new DeviceIdentificationEntryFdt3(dtmCatalogData, deviceIdentificationRow);
        }

        /// <summary>
        ///     Creates a <see cref="IDtmRuntimeFactoryFrameScope" />.
        /// </summary>
        /// <param name="baseAspects">The base aspects of the FrameScope.</param>
        /// <param name="runtimeFrame">The DTM runtime frame.</param>
        /// <returns>The <see cref="IDtmRuntimeFactoryFrameScope" /></returns>
        public IDtmRuntimeFactoryFrameScope CreateFrameScopeFactory(IBaseAspects baseAspects, IDtmRuntimeFrame runtimeFrame)
        {
            // The frame scope factory is this same instance, so its arguments are ignored.
            return this;
        }

        /// <summary>
        ///     Creates a <see cref="IDtmRuntimeFactoryProjectScope" />.
        /// </summary>
        /// <param name="baseAspects">The base aspects of the ProjectScope.</param>
        /// <param name="runtimeProject">The DTM runtime project.</param>
        /// <returns>The <see cref="IDtmRuntimeFactoryProjectScope" /></returns>
        public IDtmRuntimeFactoryProjectScope CreateProjectScopeFactory(IBaseAspects baseAspects, IDtmRuntimeProject runtimeProject)
        {
            return new DtmRuntimeFactoryProjectScopeFdt3(baseAspects, runtimeProject);
        }

        /// <summary>
        ///  Creates a type info provider corresponding to the specified Fdt3 type information.
        /// </summary>
        /// <param name="fdt3TypeInfo">The Fdt3 type information.</param>
        /// <param name="oldProvider">The old type info provider in Runtime.</param>
        /// <returns></returns>
        /// <exception cref="System.ArgumentNullException">Fdt3 type information</exception>
        public ITypeInfoProviderFdt3 CreateTypeInfoProvider(TypeInfo fdt3TypeInfo, ITypeInfoProviderFdt3 oldProvider = null)
        {
            return InternalFactoryFdt3.CreateTypeInfoProvider(fdt3TypeInfo, oldProvider);
        }

        /// <summary>
        ///     Creates the setup manifest reader fdt3.
        /// </summary>
        /// <param name="folderPath">The file path.</param>
        /// <returns>Setup manifest reader instance.</returns>
        public ISetupManifestReaderFdt3 CreateSetupManifestReader(string folderPath)
        {
            return new FileSystemSetupManifestReaderFdt3(folderPath);
        }
    }
}
