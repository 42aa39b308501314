/*
 * Builds the FDT3 runtime objects for one project: the DTM container manager, DTM list items, type
 * info providers and communication channel containers. The constructor first initializes the CLR
 * extension, then registers the factory in the IoC container, and registers an interop manager
 * only if none exists. Every type info lookup goes through the project's catalog proxy. When the
 * catalog has an entry, a provider built from that entry is preferred; otherwise the provider
 * built from the DTM node is the fallback. The container manager stored by
 * CreateDtmContainerManager is passed to every list item created after it.
 */
using System;
using System.Globalization;
using Fdt.Dtm;
using Fdt.Frame;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Common;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3
{
    internal class DtmRuntimeFactoryProjectScopeFdt3 : BaseAspectsFdt3, IDtmRuntimeFactoryProjectScope, IDtmRuntimeFactoryProjectScopeFdt3
    {
        #region Member Variables
        
        /// <summary>
        /// The project whose runtime DTM list and catalog proxy all created items and lookups use.
        /// </summary>
        private readonly IDtmRuntimeProject mFrameProject;
        /// <summary>
        /// Set once by CreateDtmContainerManager. A second call throws instead of replacing it.
        /// </summary>
        private IDtmContainerManagerFdt3 mDtmContainerManager;
        
        #endregion

        #region Construction

        public DtmRuntimeFactoryProjectScopeFdt3(IBaseAspects aspects, IDtmRuntimeProject frameProject)
            : base(aspects)
        {
            mFrameProject = frameProject;
            InternalFactoryFdt3.InitializeClrExtension(this);

            // Register this DtmRuntimeFactory instance later than the CLR extension initialization which effects already imported DTM.
            IocContainer.RegisterInstance<IDtmRuntimeFactoryProjectScopeFdt3>( this, false );

            // (The project's interop manager was registered outside these files)
            if( !IocContainer.IsRegistered<IDtmInteropManagerFdt3>() )
            {
                // An interop manager registered earlier is kept; a new one bound to this factory
                // and project is created only when none exists.
                IocContainer.RegisterInstance<IDtmInteropManagerFdt3>( new DtmInteropManagerFdt3( this, frameProject ), false );
            }
        }
        
        #endregion

        #region IDtmRuntimeFactoryProjectScope Members

        /// <summary>
        /// The returned instance is also stored, so the list items created later receive it.
        /// </summary>
        public IDtmContainerManagerBase CreateDtmContainerManager( MelmeNix.Runtime.Callbacks.IEnvironment environment )
        {
            if( mDtmContainerManager != null )
            {
                throw new InvalidOperationException( "DTM container manager already created" );
            }

            mDtmContainerManager = new Project.DtmContainerManagerFdt3( this, mFrameProject, environment );
            return mDtmContainerManager;
        }

        public IDtmRuntimeListItem CreateDtmListItem( IDtmData dtmData, MelmeNix.Runtime.ITypeInfoProvider typeInfoData )
        {
            return new Project.ListItemFdt3( this, mDtmContainerManager, mFrameProject.RuntimeDtmList, dtmData, typeInfoData );
        }
        
        /// <summary>
        /// Import path. It rejects nodes that are not FDT3 nodes, stamps the node's label into the
        /// DTM data, and resolves type info through the catalog before it builds the list item.
        /// </summary>
        public IDtmRuntimeListItem CreateDtmListItem( DtmNode dtmNode, IDtmData dtmData, ImportBehavior behavior )
        {
            var fdt3DtmNode = dtmNode as Fdt3DtmNode;
            if( fdt3DtmNode == null )
            {
                throw new ArgumentException( "DTM node type do not match the supported DTM node type" );
            }

            // The label must be written into the data before the list item is constructed from it.
            dtmData.XmlParameterTag = fdt3DtmNode.DtmSystemGuiLabel;

            // Try to create the type info provided by the DTM catalog.
            //
            // When the DTM is installed the type info provider is based on the DTM catalog.
            var typeInfoCatalog = InternalFactoryFdt3.CreateTypeInfoProvider( fdt3DtmNode );
            // A null result means the catalog has no entry for the node's type.
            var typeInfo = GetTypeInfoProviderFromCatalog( typeInfoCatalog );

            // Throws only if both behavior flags are false. For example, with NotStartDtm true, a
            // type missing from the catalog still yields a list item built on the node-based
            // provider.
            if( typeInfo == null && !behavior.NotStartDtm && !behavior.SucceedEvenDtmNotInstalled )
            {
                throw new DTMNotInstalledException( this, GuidConverter.GuidToString( dtmNode.DtmSystemTag ), 
                    "DTM assembly could not be loaded, failed to import" );
            }

            // Prefers the catalog-entry provider and falls back to the provider derived from the
            // node.
            return new Project.ListItemFdt3( this, mDtmContainerManager, mFrameProject.RuntimeDtmList, dtmData, typeInfo ?? typeInfoCatalog );
        }

        /// <summary>
        /// Uses the same catalog lookup as the import path, but the caller decides whether a
        /// missing entry is an error. On error it logs and throws using the same formatted message.
        /// </summary>
        public MelmeNix.Runtime.ITypeInfoProvider CreateTypeInfoProvider( DtmNode dtmNode, bool throwIfDtmNotInstalled )
        {
            var fdt3DtmNode = dtmNode as Fdt3DtmNode;
            if( fdt3DtmNode == null )
            {
                throw new ArgumentException( "DTM node type do not match the supported DTM node type" );
            }

            var typeInfoCatalog = InternalFactoryFdt3.CreateTypeInfoProvider( fdt3DtmNode );
            var typeInfoEntry = GetTypeInfoProviderFromCatalog( typeInfoCatalog );

            if( typeInfoEntry == null && throwIfDtmNotInstalled )
            {
                string guidValue = GuidConverter.GuidToString( dtmNode.DtmSystemTag );
                LogEvent( LogEventTypeEnum.Error, string.Format( CultureInfo.InvariantCulture, Resources.DtmRuntimeFdt3Resources.RuntimeFrameExceptionTheDtmCanNotBeImported, guidValue ) );
                throw new RuntimeFrameException( this, string.Format( CultureInfo.InvariantCulture, Resources.DtmRuntimeFdt3Resources.RuntimeFrameExceptionTheDtmCanNotBeImported, guidValue ) );
            }

            // Without a catalog entry and with throwIfDtmNotInstalled false, the node-based
            // provider is returned instead of null.
            return typeInfoEntry ?? typeInfoCatalog;
        }

        /// <summary>
        /// Only checks the node type, then reads ActiveType straight from the node without any
        /// catalog lookup.
        /// </summary>
        public TypeInfo GetActiveType( DtmNode dtmNode )
        {
            var fdt3DtmNode = dtmNode as Fdt3DtmNode;
            if( fdt3DtmNode == null )
            {
                throw new ArgumentException( "DTM node type do not match the supported DTM node type" );
            }

            return fdt3DtmNode.ActiveType;
        }

        public ICommChannelContainer CreateCommChannelContainer( IDtmContainer dtmContainer, string channelId, Guid instanceUniqueId )
        {
            // The container is handed on both as the general interface and as its FDT3 view, so it
            // must implement IDtmContainerFdt3.
            var fdt3DtmContainer = dtmContainer as IDtmContainerFdt3;
            if( fdt3DtmContainer == null )
            {
                throw new ArgumentException( "DTM container type do not match the supported DTM container type", "dtmContainer" );
            }

            return new DtmCommChannelContainerFdt3( dtmContainer, fdt3DtmContainer, channelId );
        }

        public ICommChannelContainer CreateCommChannelContainer( IEnvironmentCommChannels environment, string channelId, Guid instanceUniqueId )
        {
            // Only environments that also implement the FDT3 channel interface can supply channels
            // here.
            var environment_Fdt3 = environment as IEnvironmentCommChannelsFdt3;
            if( environment_Fdt3 == null )
            {
                throw new ArgumentException( "Environment type not match the supported DTM container manager type", "environment" );
            }

            return new EnvCommChannelContainerFdt3( this, environment_Fdt3, channelId );
        }

        public CommChannelInfo GetEnvironmentCommChannelInfo( IEnvironmentCommChannels environment, string channelId )
        {
            var environmentFdt3 = environment as IEnvironmentCommChannelsFdt3;
            if( environmentFdt3 == null )
            {
                throw new ArgumentException( "Environment type not match the supported DTM container manager type", "environment" );
            }

            // Delegates to the static helper, which takes a channel reference only long enough to
            // read its protocols.
            return EnvCommChannelContainerFdt3.GetCommChannelInfo( this, environmentFdt3, channelId );
        }
        
        /// <summary>
        /// Wraps the TypeInfo in a provider (second argument null) and looks it up in the catalog.
        /// Unlike the other lookups, it returns null when there is no entry.
        /// </summary>
        public ITypeInfoProvider GetTypeInfoProviderFromCatalog( TypeInfo typeInfo )
        {
            return GetTypeInfoProviderFromCatalog( InternalFactoryFdt3.CreateTypeInfoProvider( typeInfo, null ) );
        }

        #endregion
        
        #region Private Functions
        
        private ITypeInfoProvider GetTypeInfoProviderFromCatalog( ITypeInfoProvider typeInfoProvider )
        {
            // The catalog proxy is disposed after every lookup, including the early null return.
            using( var catalogProxy = mFrameProject.GetCatalogProxy() )
            {
                var typeInfoEntry = catalogProxy.GetDeviceTypeInfoEntry( typeInfoProvider );
                if( typeInfoEntry == null )
                {
                    // Type is not included in catalog!
                    return null;
                }

                // Converts the catalog entry into a provider, so callers receive catalog-based
                // type info rather than node-based type info.
                return InternalFactoryFdt3.CreateTypeInfoProvider( typeInfoEntry );
            }
        }

        #endregion
    }
}
