/*
 * Registers the FDT 1.2 runtime services in the host's IoC container and creates FDT 1.2 catalogs,
 * project scope factories, type information providers and validators. RegisterDtmRuntimeTypes must
 * run first: it stores the base aspects that CreateFdt1Validator, UpdateFdtSchemaPath and
 * RegisterPrivateInterface read. It also registers the platform factory the validator needs and
 * the surrogate process factory that private interfaces go to. Which platform factory is used
 * follows the configured FDT 1.2 threading model. The same instance serves as the runtime factory,
 * the frame scope factory and the FDT 1.2 runtime frame.
 */
using System;
using Fdt.Dtm;
using Interop.NativeUtilities;
using MelmeNix.DtmRuntime.Fdt1.PlatformDependent;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.DtmRuntime.Fdt1.Registration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt1;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Factory class providing all FDT 1.2 specific container objects. It is also the frame scope factory and the
    /// FDT 1.2 entry point of the runtime frame (<see cref="IRuntimeFrameFdt1"/>).
    /// </summary>
    public class DtmRuntimeFactoryFdt1 : IDtmRuntimeFactory, IDtmRuntimeFactoryFdt1, IDtmRuntimeFactoryFrameScope, IRuntimeFactoryFdt1, IRuntimeFrameFdt1
    {
        /// <summary>Setting that switches the validation of FDT 1.2 XML documents against the FDT schemas on.</summary>
        private const string DoValidationSetting = @"configuration/appSettings/SchemaValidation/add[@key = ""DoValidation""]";

        /// <summary>
        /// Null until RegisterDtmRuntimeTypes runs; the methods that read it throw
        /// NullReferenceException before then.
        /// </summary>
        private IBaseAspects m_baseAspects;

        /// <summary>
        /// Nothing is set here; the instance becomes usable only through RegisterDtmRuntimeTypes.
        /// </summary>
        public DtmRuntimeFactoryFdt1()
        {
        }

        /// <summary>FDT major version 1.</summary>
        public int SupportedFdtVersion => InternalModuleInfo.MajorFdtVersion;

        /// <summary>
        /// Returns this instance, which implements IRuntimeFactoryFdt1 itself.
        /// </summary>
        public IRuntimeFactoryFdt1 RuntimeFactoryFdt1 => this;

        /// <summary>
        /// Registers all FDT 1.2 runtime types. Each type is registered only if absent, so registrations made
        /// earlier by the host win.
        /// </summary>
        public void RegisterDtmRuntimeTypes(IBaseAspects baseAspects)
        {
            // Kept because the validator and the surrogate factory are created with these aspects.
            m_baseAspects = baseAspects ?? throw new ArgumentNullException(nameof(baseAspects));
            var container = baseAspects.IocContainer;

            if (!container.IsRegistered<IDtmRuntimeFactoryFdt1>())
            {
                // This instance is registered under two interfaces, so resolving either one yields
                // the same object.
                container.RegisterInstance<IDtmRuntimeFactoryFdt1>(this, false);
            }

            if (!container.IsRegistered<IRuntimeFactoryFdt1>())
            {
                container.RegisterInstance<IRuntimeFactoryFdt1>(this, false);
            }

            if (!container.IsRegistered<IFdtCategoryManager>())
            {
                container.RegisterInstance<IFdtCategoryManager>(new FdtCategoryManager(), true);
            }

            // In-process DTMs are created locally; every other threading model creates COM objects in a surrogate.
            if (!container.IsRegistered<IPlatformFactory>())
            {
                // The threading model is read with sharedThread passed as its default, so without
                // a configured model the local factory is chosen; any other model gives the remote
                // factory built on the container.
                IPlatformFactory platformFactory = GetFdt1ThreadingModel(baseAspects) == DTMThreadingModelEnum.sharedThread
                    ? new PlatformFactoryLocal()
                    : (IPlatformFactory)new PlatformFactoryRemote(container);
                container.RegisterInstance(platformFactory, true);
            }

            // Registered before the validator step; RegisterPrivateInterface later resolves this
            // factory and casts it to IFdt1PrivateInterfaceRegister.
            if (!container.IsRegistered<IFdt1SurrogateProcessFactory>())
            {
                container.RegisterInstance<IFdt1SurrogateProcessFactory>(new Fdt1SurrogateProcessFactory(baseAspects), true);
            }

            if (!container.IsRegistered<IFdt1Validator>())
            {
                // Must come after the platform factory registration, because CreateFdt1Validator
                // resolves IPlatformFactory for its COM factory; DoValidation is read with false
                // as its default.
                container.RegisterInstance(CreateFdt1Validator(baseAspects.Settings.FdtXmlSchemaPath, baseAspects.Settings.GetSetting(DoValidationSetting, false)), true);
            }

            if (!container.IsRegistered<MelmeNix.Runtime.Utilities.ISynchronizationContext>())
            {
                container.RegisterInstance<MelmeNix.Runtime.Utilities.ISynchronizationContext>(new MelmeNix.Runtime.Utilities.SynchronizationContextFdt1(), true);
            }

            if (!container.IsRegistered<IDtmInfoReader>())
            {
                // Unlike the other entries, this is a type mapping rather than an instance, given
                // baseAspects.
                container.RegisterType(typeof(IDtmInfoReader), typeof(DtmInfoReader), baseAspects);
            }

            if (!container.IsRegistered<IDtmInteropManagerFdt1>())
            {
                // The interop manager registers its FDT 1.2 factory at construction and tries to
                // load the FDT1-from-2 factory by name, logging a warning if that fails.
                container.RegisterInstance<IDtmInteropManagerFdt1>(new DtmInteropManagerFdt1(baseAspects), false);
            }

            // the protocol transformers of the FDT 1/2 interops (025, 026), found through the FDT registry's transformer manifests
            if (!container.IsRegistered<IFdtTransformerManager>())
            {
                // The registry reader has no check of its own, so it is added only when the
                // transformer manager is absent; both casts to BaseAspects throw
                // InvalidCastException for any other IBaseAspects implementation.
                container.RegisterInstance<MelmeNix.Runtime.Fdt2Runtime.Registration.IFdtRegistryReader>(new MelmeNix.Runtime.Fdt2Runtime.Registration.FdtRegistryReader((BaseAspects)baseAspects), true);
                container.RegisterInstance<IFdtTransformerManager>(new MelmeNix.Runtime.FdtInterop.FdtInteropManager((BaseAspects)baseAspects, null), true);
            }
        }

        public IDtmRuntimeCatalog CreateRuntimeCatalog(IBaseAspects baseAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset dataset)
        {
            return new DtmCatalogFdt1(baseAspects, dtmCatalog, dataset);
        }

        public ICatalogVerifier CreateCatalogVerifier(IBaseAspects baseAspects)
        {
            return new CatalogVerifierFdt1();
        }

        public IDtmRuntimeFactoryFrameScope CreateFrameScopeFactory(IBaseAspects baseAspects, IDtmRuntimeFrame runtimeFrame)
        {
            // The frame scope is this same factory, so no per-frame state is kept here.
            return this;
        }

        public IDtmRuntimeFactoryProjectScope CreateProjectScopeFactory(IBaseAspects baseAspects, IDtmRuntimeProject runtimeProject)
        {
            return new DtmRuntimeFactoryProjectScopeFdt1(baseAspects, runtimeProject);
        }

        /// <summary>
        /// Rejects null and then delegates to the static TypeInfoProviderFdt1.BuildIdentifier.
        /// </summary>
        public string BuildDeviceTypeIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null)
            {
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            }

            return TypeInfoProviderFdt1.BuildIdentifier(deviceTypeInfoEntry);
        }

        public ITypeInfoProvider CreateTypeInfoProvider(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null)
            {
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            }

            return new TypeInfoProviderFdt1(deviceTypeInfoEntry);
        }

        public ITypeInfoProvider DeserializeTypeInfoProvider(byte[] data, int fdtMajorVersion)
        {
            if (data == null)
            {
                throw new ArgumentNullException(nameof(data));
            }

            // fdtMajorVersion is not used; the data is always read as FDT 1.2.
            return TypeInfoProviderFdt1.TryDeserialize(data);
        }

        public IDeviceIdentificationEntry CreateDeviceIdentificationEntry(IDtmCatalogData dtmCatalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow)
        {
            return new DeviceIdentificationEntryFdt1(dtmCatalogData, deviceIdentificationRow);
        }

        /// <summary>
        /// This overload takes a DTM given by category, ProgId and device type XML, rather than a
        /// catalog entry.
        /// </summary>
        public ITypeInfoProviderFdt1 CreateTypeInfoProvider(DtmCategory dtmCategory, string dtmProgId, string dtmDeviceTypeInfo, FDTVersion supportedFdtVersion)
        {
            return new TypeInfoProviderFdt1(dtmCategory, dtmProgId, dtmDeviceTypeInfo, supportedFdtVersion);
        }

        public string GetNeutralFormOfXml(string xml)
        {
            return XmlFunctions.GetNeutralFormOf(xml);
        }

        public IFdt1Validator CreateFdt1Validator(string xmlSchemaPath, bool validateForFdtXmlSchema)
        {
            // Reads m_baseAspects and resolves IPlatformFactory, so it works only after
            // RegisterDtmRuntimeTypes has run and registered the platform factory.
            return new FdtValidator(xmlSchemaPath, validateForFdtXmlSchema, m_baseAspects.IocContainer.Resolve<IPlatformFactory>(true).ComFactory);
        }

        /// <summary>The FDT 1.2 XML documents are from now on validated against the schemas in the given folder.</summary>
        public void UpdateFdtSchemaPath(Uri schemataSourcePath)
        {
            if (schemataSourcePath == null)
            {
                throw new ArgumentNullException(nameof(schemataSourcePath));
            }

            // Uses the URI's local file system form (Uri.LocalPath) and reads DoValidation again,
            // so a changed setting also takes effect; the new validator is registered again under
            // IFdt1Validator.
            m_baseAspects.IocContainer.RegisterInstance(CreateFdt1Validator(schemataSourcePath.LocalPath, m_baseAspects.Settings.GetSetting(DoValidationSetting, false)), true);
        }

        /// <summary>
        /// Resolves the surrogate process factory and casts it; this throws InvalidCastException if
        /// the registered factory does not implement IFdt1PrivateInterfaceRegister.
        /// </summary>
        public void RegisterPrivateInterface(Guid iid)
        {
            ((IFdt1PrivateInterfaceRegister)m_baseAspects.IocContainer.Resolve<IFdt1SurrogateProcessFactory>(true)).RegisterPrivateInterface(iid);
        }

        /// <summary>
        /// Reads the model from baseAspects.Settings with sharedThread as the default, which in
        /// RegisterDtmRuntimeTypes selects the local platform factory.
        /// </summary>
        internal static DTMThreadingModelEnum GetFdt1ThreadingModel(IBaseAspects baseAspects)
        {
            return Project.DtmContainerManagerFdt1.GetFdt1ThreadingModel(baseAspects.Settings, DTMThreadingModelEnum.sharedThread);
        }
    }
}
