/*
 * Stands in for the project-scope factory of an FDT version that is not in use. It hands back a
 * placeholder container manager and a null comm-channel info, and every other factory call throws.
 * Version 0 yields InvalidOperationException, and any other version yields
 * FdtVersionDisabledException carrying that version.
 */
using System;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Exceptions;
using Fdt.Frame.ImportExport;

namespace MelmeNix.Runtime.FdtVersioning
{
    /// <summary>
    /// NullObject implementation of interface IDtmRuntimeFactoryProjectScope. It is used when a specific FDT version shall not be used within a DTMContainer instance.
    /// </summary>
    internal class DtmRuntimeFactoryProjectScopeNullObject : IDtmRuntimeFactoryProjectScope
    {
        private readonly int _fdtVersion;

        public DtmRuntimeFactoryProjectScopeNullObject(int fdtVersion)
        {
            _fdtVersion = fdtVersion;
        }

        IDtmContainerManagerBase IDtmRuntimeFactoryProjectScope.CreateDtmContainerManager(Callbacks.IEnvironment env)
        {
            // Creating the container manager does not throw, so the project-scope router, which
            // asks every version slot for a manager, can hold this object. The returned
            // placeholder keeps the version number.
            return new DtmContainerManagerNullObject(_fdtVersion);
        }

        IDtmRuntimeListItem IDtmRuntimeFactoryProjectScope.CreateDtmListItem(IDtmData data, ITypeInfoProvider typeInfoProvider)
        {
            ThrowFdtVersionNotSupportedException();
            // Never reached, since the helper always throws; the return statement exists only
            // because the method must return a value.
            return null;
        }

        IDtmRuntimeListItem IDtmRuntimeFactoryProjectScope.CreateDtmListItem(DtmNode node, IDtmData data, ImportBehavior importBehavior)
        {
            ThrowFdtVersionNotSupportedException();
            return null;
        }

        public ITypeInfoProvider CreateTypeInfoProvider(DtmNode node, bool populate)
        {
            ThrowFdtVersionNotSupportedException();
            return null;
        }

        public Fdt.Dtm.TypeInfo GetActiveType(DtmNode node)
        {
            ThrowFdtVersionNotSupportedException();
            return null;
        }

        public ICommChannelContainer CreateCommChannelContainer(IDtmContainer dtmContainer, string physicalLayerId, Guid applicationLayerProtocolIdentifier)
        {
            ThrowFdtVersionNotSupportedException();
            return null;
        }

        public ICommChannelContainer CreateCommChannelContainer(Callbacks.IEnvironmentCommChannels environment, string physicalLayerId, Guid applicationLayerProtocolIdentifier)
        {
            ThrowFdtVersionNotSupportedException();
            return null;
        }

        public CommChannelInfo GetEnvironmentCommChannelInfo(Callbacks.IEnvironmentCommChannels environment, string physicalLayerId)
        {
            // Unlike the other members, this one returns null without throwing, so callers must
            // handle a null result.
            return null;
        }

        private void ThrowFdtVersionNotSupportedException()
        {
            // Version 0 gets an InvalidOperationException instead of FdtVersionDisabledException.
            // Both messages are formatted with the version number, and the disabled-version
            // exception is raised with no source object.
            if (_fdtVersion == 0)
                throw new InvalidOperationException(string.Format(Resources.Fdt.IMultiFactoryEntryProvider011, _fdtVersion));
            throw new FdtVersionDisabledException(null, string.Format(Resources.FrameResources.DtmRuntimeFactoryFrameScopeRouter002, _fdtVersion), _fdtVersion);
        }
    }
}
