/*
 * Wires the FDT 2 runtime services into the IoC container and creates FDT 2 specific catalog, type
 * info, proxy, manifest and scope objects. RegisterDtmRuntimeTypes adds a mapping only when none
 * exists for that interface, so registrations made earlier by other components win and repeated
 * calls change nothing. The frame-scope factory is this instance itself, while each project gets a
 * new project-scope factory. Most creation methods check their arguments and then forward to
 * InternalFactoryFdt2, static helpers of TypeInfoProviderFdt2, or a constructor. Proxy creation
 * and type info provider creation therefore behave the same whether reached through this factory
 * or the interop factory.
 */
using System;
using MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager;
using MelmeNix.DtmRuntime.Fdt2.Frame;
using MelmeNix.DtmRuntime.Fdt2.Registration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.DtmRuntime.Registration;
using Fdt.ClrExtension;

namespace MelmeNix.DtmRuntime.Fdt2
{
    public class DtmRuntimeFactoryFdt2 : IDtmRuntimeFactory, IDtmRuntimeFactoryFdt2, IDtmRuntimeFactoryFrameScope, IRuntimeFactoryFdt2
    {
        #region Methods
        public void RegisterDtmRuntimeTypes(IBaseAspects baseAspects)
        {
            if (baseAspects == null)
            {
                // The IoC container is read from the aspects, so a null argument is rejected
                // before that access.
                throw new ArgumentNullException(nameof(baseAspects));
            }

            IIocContainer iocContainer = baseAspects.IocContainer;

            // Each IsRegistered guard below keeps an existing mapping, so this factory instance is
            // registered only when no other factory was.
            if (!iocContainer.IsRegistered<IDtmRuntimeFactoryFdt2>())
            {
                iocContainer.RegisterInstance(typeof(IDtmRuntimeFactoryFdt2), this, false);
            }

            if (!iocContainer.IsRegistered<IClrExtensionManager>())
            {
                // Registered by type, so the container builds the implementation itself instead of
                // receiving a prepared instance.
                iocContainer.RegisterType(typeof(IClrExtensionManager), typeof(ClrExtensionManager.ClrExtensionManager));
            }

            if (!iocContainer.IsRegistered<IFdtRegistryReaderFdt2>())
            {
                iocContainer.RegisterType(typeof(IFdtRegistryReaderFdt2), typeof(FdtRegistryReaderFdt2));
            }

            if (!iocContainer.IsRegistered<IStaticFunctionManagerFdt2>())
            {
                iocContainer.RegisterType(typeof(IStaticFunctionManagerFdt2), typeof(StaticFunctionManagerFdt2));
            }

            // (The frame registered these; without them the CLR extension and the UI containers cannot start)
            if (!iocContainer.IsRegistered<IChildProcessManager>())
            {
                // These two are created here as ready instances and registered, unlike the type
                // registrations above.
                iocContainer.RegisterInstance<IChildProcessManager>(new ChildProcessManagerFdt2(), true);
            }

            if (!iocContainer.IsRegistered<MelmeNix.Runtime.Utilities.ISynchronizationContext>())
            {
                iocContainer.RegisterInstance<MelmeNix.Runtime.Utilities.ISynchronizationContext>(new MelmeNix.Runtime.Utilities.SynchronizationContextFdt2(), true);
            }
        }

        /// <inheritdoc />
        public Fdt.Frame.IDtmProxy CreateDtmProxy(IDtmContainerFdt2 fdt2DtmContainer, Guid ownerDtmSystemTag)
        {
            return InternalFactoryFdt2.CreateDtmProxy(fdt2DtmContainer, ownerDtmSystemTag);
        }

        /// <inheritdoc />
        public IUiManifestEntryFdt2[] CreateUiManifestInfos(DTMCatalogDataset.UiManifestRow[] rows)
        {
            // Null input throws; an empty array gives an empty result.
            if (rows == null)
                throw new ArgumentNullException(nameof(rows));

            // One entry per row, kept in the same order as the input.
            IUiManifestEntryFdt2[] uiManifestInfo = new IUiManifestEntryFdt2[rows.Length];
            for (int i = 0; i < rows.Length; i++)
                uiManifestInfo[i] = new UiManifestEntryFdt2(rows[i]);

            return uiManifestInfo;
        }

        /// <inheritdoc />
        public ICustomBusAddressProviderFdt2 CreateCustomBusAddressProvider(ICustomBusAddressProviderFdt2 externalAddressProvider)
        {
            // The external provider is wrapped as given and not checked here.
            return new CustomBusAddressProviderFdt2(externalAddressProvider);
        }
        #endregion

        #region Properties

        /// <inheritdoc />
        public int SupportedFdtVersion
        {
            get
            {
                // Fixed at 2 for this factory.
                return 2;
            }
        }
        #endregion

        #region IDtmDeploymentInfoFactory Members

        /// <inheritdoc />
        public IDtmRuntimeCatalog CreateRuntimeCatalog(IBaseAspects baseAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset dataset)
        {
            var result = new DtmCatalogFdt2(baseAspects, dtmCatalog, dataset);
            return result;
        }

        /// <inheritdoc />
        public ICatalogVerifier CreateCatalogVerifier(IBaseAspects baseAspects)
        {
            return new CatalogVerifierFdt2(baseAspects);
        }

        /// <inheritdoc />
        public string BuildDeviceTypeIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null)
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            // Identifier building is delegated to TypeInfoProviderFdt2, so identifiers match those
            // its providers produce.
            return TypeInfoProviderFdt2.BuildIdentifier(deviceTypeInfoEntry);
        }

        /// <inheritdoc />
        public ITypeInfoProvider CreateTypeInfoProvider(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null)
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            return InternalFactoryFdt2.CreateTypeInfoProvider(deviceTypeInfoEntry);
        }

        /// <inheritdoc />
        public ITypeInfoProvider DeserializeTypeInfoProvider(byte[] data, int fdtMajorVersion)
        {
            if (data == null)
                throw new ArgumentNullException(nameof(data));
            // Only null data is rejected here; everything else is left to TryDeserialize.
            return TypeInfoProviderFdt2.TryDeserialize(data);
        }

        /// <inheritdoc />
        public IDeviceIdentificationEntry CreateDeviceIdentificationEntry(IDtmCatalogData dtmCatalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow)
        {
            return new DeviceIdentificationEntryFdt2(dtmCatalogData, deviceIdentificationRow);
        }

        public IDtmRuntimeFactoryFrameScope CreateFrameScopeFactory(IBaseAspects baseAspects, IDtmRuntimeFrame runtimeFrame)
        {
            // Every frame scope gets this same instance, which implements the frame-scope
            // interface itself.
            return this;
        }

        public IDtmRuntimeFactoryProjectScope CreateProjectScopeFactory(IBaseAspects baseAspects, IDtmRuntimeProject runtimeProject)
        {
            // A new project-scope factory is created for each call.
            return new DtmRuntimeFactoryProjectScopeFdt2(baseAspects, runtimeProject);
        }

        public ITypeInfoProviderFdt2 CreateTypeInfoProvider(Fdt.Dtm.TypeInfo fdt2TypeInfo, ITypeInfoProviderFdt2 oldProvider = null)
        {
            // The optional old provider is passed on unchanged, null by default.
            return InternalFactoryFdt2.CreateTypeInfoProvider(fdt2TypeInfo, oldProvider);
        }

        public Fdt.Frame.IDtmProxy CreateDtmProxy(IDtmContainer dtmContainer, Guid ownerSystemTag)
        {
            // A direct cast: a container that is not an FDT 2 container throws
            // InvalidCastException here.
            return InternalFactoryFdt2.CreateDtmProxy((IDtmContainerFdt2)dtmContainer, ownerSystemTag);
        }

        public IProtocolManifestReaderFdt2 CreateProtocolManifestReader(IRuntimeFrame runtimeFrame)
        {
            // The runtime frame is cast to IBaseAspects, so a frame not implementing it throws
            // InvalidCastException.
            return new ProtocolManifestReaderFdt2((IBaseAspects)runtimeFrame);
        }

        public ISetupManifestReaderFdt2 CreateSetupManifestReader(string folderPath)
        {
            // Manifests are read from the given folder in the file system.
            return new FileSystemSetupManifestReaderFdt2(folderPath);
        }
        #endregion
    }
}
