/*
 * Factory for the FDT 2 runtime objects of one frame project. The constructor initializes the CLR
 * extension, registers the factory in the IoC container and registers an interop manager if none
 * exists. CreateDtmContainerManager may run only once and must come before CreateDtmListItem,
 * because every list item gets the stored manager. On import, type info is looked up in the
 * installed catalog first, falling back to one built from the DTM node. Entry points that take a
 * node, container or environment cast it to its FDT 2 form and throw ArgumentException on a
 * mismatch.
 */
using System;
using System.Globalization;
using Fdt.Dtm;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt2.Project;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Project-scoped factory for FDT 2 DTMs: creates the single container manager, list items, type info providers
    /// and communication channel containers for one frame project (written like the FDT 3 runtime's
    /// DtmRuntimeFactoryProjectScopeFdt3, which is adapted from this class).
    /// </summary>
    internal class DtmRuntimeFactoryProjectScopeFdt2 : BaseAspectsFdt2, IDtmRuntimeFactoryProjectScope, IDtmRuntimeFactoryProjectScopeFdt2
    {
        private readonly IDtmRuntimeProject mFrameProject;
        /// <summary>
        /// Assigned once by CreateDtmContainerManager; list items created before that receive null.
        /// </summary>
        private IDtmContainerManagerFdt2 mDtmContainerManager;

        public DtmRuntimeFactoryProjectScopeFdt2(IBaseAspects aspects, IDtmRuntimeProject frameProject)
            : base(aspects)
        {
            mFrameProject = frameProject;

            // The CLR extension is initialized before this instance is registered, so it acts on DTMs imported before.
            InternalFactoryFdt2.InitializeClrExtension(this);
            // Registration makes this factory resolvable as IDtmRuntimeFactoryProjectScopeFdt2 by
            // other FDT 2 components.
            IocContainer.RegisterInstance<IDtmRuntimeFactoryProjectScopeFdt2>(this, false);

            // An existing registration is kept, so a manager created earlier keeps serving, bound
            // to the project it was created with.
            if (!IocContainer.IsRegistered<IDtmInteropManagerFdt2>())
            {
                IocContainer.RegisterInstance<IDtmInteropManagerFdt2>(new DtmInteropManagerFdt2(this, frameProject), false);
            }
        }

        #region IDtmRuntimeFactoryProjectScope Members

        public IDtmContainerManagerBase CreateDtmContainerManager(IEnvironment environment)
        {
            // Only one container manager may exist per factory: the list items hold it.
            if (mDtmContainerManager != null)
            {
                // A second call throws rather than replacing the manager already given to existing
                // list items.
                throw new InvalidOperationException("DTM container manager already created");
            }

            mDtmContainerManager = new DtmContainerManagerFdt2(this, mFrameProject, environment);
            return mDtmContainerManager;
        }

        public IDtmRuntimeListItem CreateDtmListItem(IDtmData dtmData, ITypeInfoProvider typeInfoData)
        {
            return new ListItemFdt2(this, mDtmContainerManager, mFrameProject.RuntimeDtmList, dtmData, typeInfoData);
        }

        public IDtmRuntimeListItem CreateDtmListItem(DtmNode dtmNode, IDtmData dtmData, ImportBehavior behavior)
        {
            var fdt2DtmNode = dtmNode as Fdt2DtmNode;
            if (fdt2DtmNode == null)
            {
                throw new ArgumentException("DTM node type do not match the supported DTM node type");
            }

            // The node's DTM system GUI label is stored as the DTM data's XmlParameterTag.
            dtmData.XmlParameterTag = fdt2DtmNode.DtmSystemGuiLabel;

            // When the DTM is installed the type info provider is the one of the DTM catalog.
            var typeInfoNode = InternalFactoryFdt2.CreateTypeInfoProvider(fdt2DtmNode);
            // Null when the DTM type is not in the installed catalog.
            var typeInfo = GetTypeInfoProviderFromCatalog(typeInfoNode);

            // With both flags false, a DTM missing from the catalog fails the import. If either
            // NotStartDtm or SucceedEvenDtmNotInstalled is true, the item is still created, using
            // the type info built from the node.
            if (typeInfo == null && !behavior.NotStartDtm && !behavior.SucceedEvenDtmNotInstalled)
            {
                throw new DTMNotInstalledException(this, GuidConverter.GuidToString(dtmNode.DtmSystemTag), "DTM assembly could not be loaded, failed to import");
            }

            // The catalog's type info wins over the one built from the node.
            return new ListItemFdt2(this, mDtmContainerManager, mFrameProject.RuntimeDtmList, dtmData, typeInfo ?? typeInfoNode);
        }

        public ITypeInfoProvider CreateTypeInfoProvider(DtmNode dtmNode, bool throwIfDtmNotInstalled)
        {
            var fdt2DtmNode = dtmNode as Fdt2DtmNode;
            if (fdt2DtmNode == null)
            {
                throw new ArgumentException("DTM node type do not match the supported DTM node type");
            }

            var typeInfoNode = InternalFactoryFdt2.CreateTypeInfoProvider(fdt2DtmNode);
            var typeInfoEntry = GetTypeInfoProviderFromCatalog(typeInfoNode);

            // Unlike the import path, this logs the error before throwing, and only the
            // throwIfDtmNotInstalled flag decides.
            if (typeInfoEntry == null && throwIfDtmNotInstalled)
            {
                string message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.RuntimeFrameExceptionTheDtmCanNotBeImported, GuidConverter.GuidToString(dtmNode.DtmSystemTag));
                LogEvent(LogEventTypeEnum.Error, message);
                throw new RuntimeFrameException(this, message);
            }

            return typeInfoEntry ?? typeInfoNode;
        }

        public TypeInfo GetActiveType(DtmNode dtmNode)
        {
            var fdt2DtmNode = dtmNode as Fdt2DtmNode;
            if (fdt2DtmNode == null)
            {
                throw new ArgumentException("DTM node type do not match the supported DTM node type");
            }

            // The active type comes straight from the node, without a catalog lookup.
            return fdt2DtmNode.ActiveType;
        }

        public ICommChannelContainer CreateCommChannelContainer(IDtmContainer dtmContainer, string channelId, Guid childDtmSystemTag)
        {
            var fdt2DtmContainer = dtmContainer as IDtmContainerFdt2;
            if (fdt2DtmContainer == null)
            {
                throw new ArgumentException("DTM container type do not match the supported DTM container type", nameof(dtmContainer));
            }

            // The parent container is passed twice: once as the base aspects, so the channel
            // container shares the parent's aspects, and once as the FDT 2 DTM that owns the
            // channel.
            return new DtmCommChannelContainerFdt2(dtmContainer, fdt2DtmContainer, channelId);
        }

        public ICommChannelContainer CreateCommChannelContainer(IEnvironmentCommChannels environment, string channelId, Guid childDtmSystemTag)
        {
            var environmentFdt2 = environment as IEnvironmentCommChannelsFdt2;
            if (environmentFdt2 == null)
            {
                throw new ArgumentException("Environment type not match the supported DTM container manager type", nameof(environment));
            }

            // Environment channels get this factory's aspects instead, as they have no parent DTM.
            return new EnvCommChannelContainerFdt2(this, environmentFdt2, channelId);
        }

        public CommChannelInfo GetEnvironmentCommChannelInfo(IEnvironmentCommChannels environment, string channelId)
        {
            var environmentFdt2 = environment as IEnvironmentCommChannelsFdt2;
            if (environmentFdt2 == null)
            {
                throw new ArgumentException("Environment type not match the supported DTM container manager type", nameof(environment));
            }

            // Reads the channel info through the static helper without creating a container.
            return EnvCommChannelContainerFdt2.GetCommChannelInfo(this, environmentFdt2, channelId);
        }

        /// <summary>
        /// Returns null when the type is not in the installed catalog.
        /// </summary>
        public ITypeInfoProvider GetTypeInfoProviderFromCatalog(TypeInfo typeInfo)
        {
            // The bare TypeInfo is wrapped in a provider, with null as the second argument, before
            // the catalog lookup.
            return GetTypeInfoProviderFromCatalog(InternalFactoryFdt2.CreateTypeInfoProvider(typeInfo, null));
        }

        #endregion

        private ITypeInfoProvider GetTypeInfoProviderFromCatalog(ITypeInfoProvider typeInfoProvider)
        {
            // The catalog proxy is disposed on both return paths; the provider is built from the
            // entry before that happens.
            using (var catalogProxy = mFrameProject.GetCatalogProxy())
            {
                var typeInfoEntry = catalogProxy.GetDeviceTypeInfoEntry(typeInfoProvider);
                if (typeInfoEntry == null)
                {
                    return null;
                }

                return InternalFactoryFdt2.CreateTypeInfoProvider(typeInfoEntry);
            }
        }
    }
}
