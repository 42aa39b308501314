/*
 * Sends project-scope factory calls to one of several per-version factories, picking the array
 * element whose index equals the FDT major version taken from the call's argument.
 * Container-manager creation works differently. The direct single-manager call is rejected, and
 * IDtmContainerManagersFactory asks every element for its manager instead. Callers therefore get
 * one manager per version slot, including slots filled by null objects.
 */
using System;
using System.Linq;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using Callbacks = MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime.FdtVersioning
{
    internal class DtmRuntimeFactoryProjectScopeRouter : BaseAspectsCore, IDtmContainerManagersFactory, IDtmRuntimeFactoryProjectScope
    {
        /// <summary>
        /// Indexed by FDT major version; CreateDtmContainerManagers returns managers in the same
        /// order, so position n of its result belongs to version n.
        /// </summary>
        private readonly IDtmRuntimeFactoryProjectScope[] _dtmRuntimeFactoryProjectScopes;

        public DtmRuntimeFactoryProjectScopeRouter(IBaseAspects baseAspects, IDtmRuntimeFactoryProjectScope[] dtmRuntimeFactoryProjectScopes) : base(baseAspects)
        {
            _dtmRuntimeFactoryProjectScopes = dtmRuntimeFactoryProjectScopes;
        }

        IDtmContainerManagerBase IDtmRuntimeFactoryProjectScope.CreateDtmContainerManager(Callbacks.IEnvironment env)
        {
            // Always throws; managers must be created through
            // IDtmContainerManagersFactory.CreateDtmContainerManagers, which builds one per
            // version slot.
            throw new InvalidOperationException("Method IDtmRuntimeFactoryProjectScope.CreateDtmContainerManager not supposed to be called directly on this object");
        }

        IDtmRuntimeListItem IDtmRuntimeFactoryProjectScope.CreateDtmListItem(IDtmData data, ITypeInfoProvider typeInfoProvider)
        {
            if (data == null) throw new ArgumentNullException("data");
            // The type info provider decides the version when present; otherwise the version is
            // taken from the DTM data, which is why only data is null-checked.
            var fdtVersionMajor = typeInfoProvider != null ? FdtVersions.GetMajor(typeInfoProvider) : FdtVersions.GetMajor(data);
            return _dtmRuntimeFactoryProjectScopes[fdtVersionMajor].CreateDtmListItem(data, typeInfoProvider);
        }

        IDtmRuntimeListItem IDtmRuntimeFactoryProjectScope.CreateDtmListItem(DtmNode node, IDtmData data, ImportBehavior importBehavior)
        {
            if (data == null) throw new ArgumentNullException("data");
            if (node == null) throw new ArgumentNullException("node");
            if (importBehavior == null) throw new ArgumentNullException("importBehavior");
            // The node alone selects the version; data and importBehavior are checked only so that
            // null never reaches the version factory.
            return _dtmRuntimeFactoryProjectScopes[FdtVersions.GetMajor(node)].CreateDtmListItem(node, data, importBehavior);
        }

        ITypeInfoProvider IDtmRuntimeFactoryProjectScope.CreateTypeInfoProvider(DtmNode node, bool populate)
        {
            return _dtmRuntimeFactoryProjectScopes[FdtVersions.GetMajor(node)].CreateTypeInfoProvider(node, populate);
        }

        Fdt.Dtm.TypeInfo IDtmRuntimeFactoryProjectScope.GetActiveType(DtmNode node)
        {
            return _dtmRuntimeFactoryProjectScopes[FdtVersions.GetMajor(node)].GetActiveType(node);
        }

        IDtmContainerManagerBase[] IDtmContainerManagersFactory.CreateDtmContainerManagers(Callbacks.IEnvironment env)
        {
            // ToArray evaluates the Select at once, so every element's CreateDtmContainerManager
            // runs exactly once, in array order, during this call; an element that throws ends the
            // whole call.
            return _dtmRuntimeFactoryProjectScopes.Select(p => p.CreateDtmContainerManager(env)).ToArray();
        }

        public ICommChannelContainer CreateCommChannelContainer(IDtmContainer dtmContainer, string physicalLayerId, Guid applicationLayerProtocolIdentifier)
        {
            if (dtmContainer == null) throw new ArgumentNullException(nameof(dtmContainer));
            // The container's own version picks the factory; physical layer and protocol id are
            // passed through as given.
            return _dtmRuntimeFactoryProjectScopes[FdtVersions.GetMajor(dtmContainer)].CreateCommChannelContainer(dtmContainer, physicalLayerId, applicationLayerProtocolIdentifier);
        }

        public ICommChannelContainer CreateCommChannelContainer(Callbacks.IEnvironmentCommChannels environment, string physicalLayerId, Guid applicationLayerProtocolIdentifier)
        {
            if (environment == null) throw new ArgumentNullException(nameof(environment));
            return _dtmRuntimeFactoryProjectScopes[FdtVersions.GetMajor(environment)].CreateCommChannelContainer(environment, physicalLayerId, applicationLayerProtocolIdentifier);
        }

        public CommChannelInfo GetEnvironmentCommChannelInfo(Callbacks.IEnvironmentCommChannels environment, string physicalLayerId)
        {
            if (environment == null) throw new ArgumentNullException(nameof(environment));
            // The environment, not the physical layer id, selects the factory; if that slot holds
            // DtmRuntimeFactoryProjectScopeNullObject, the result is null rather than an
            // exception.
            return _dtmRuntimeFactoryProjectScopes[FdtVersions.GetMajor(environment)].GetEnvironmentCommChannelInfo(environment, physicalLayerId);
        }
    }
}
