/*
 * Takes the place of a container manager for an FDT major version that is disabled, or for version
 * 0. Members that act on one DTM, or that read state or events, always throw. Bulk operations and
 * the FDT1 extras do nothing or return empty results, so callers that fan out to all managers can
 * pass over it. Version 0 yields InvalidOperationException; every other version yields
 * FdtVersionDisabledException carrying that version.
 */
namespace MelmeNix.Runtime.FdtVersioning
{
    using MelmeNix.DtmRuntime;
    using MelmeNix.Runtime.Exceptions;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;
    using System.Text;

    [SuppressMessage("Reliability", "CA2000:Objekte verwerfen, bevor Bereich verloren geht", Justification = "Dies wird im Erfolgsfall übernommen, sonst entsprechend entsorgt.")]
    internal class DtmContainerManagerNullObject : IDtmContainerManagerBase, IDtmContainerManagerFdt1Extra
    {
        /// <summary>
        /// Used in the exception messages and to choose between the two exception types.
        /// </summary>
        private readonly int fdtMajorVersion;

        public DtmContainerManagerNullObject(int version)
        {
            this.fdtMajorVersion = version;
        }

        bool IDtmContainerManagerBase.HasRunningDtm
        {
            get
            {
                this.ThrowExceptionAlways();
                // Never reached, because ThrowExceptionAlways does not return; it is only there to
                // satisfy the compiler.
                return false;
            }
        }

        int IDtmContainerManagerBase.DtmContainerCount
        {
            get
            {
                this.ThrowExceptionAlways();
                return 0;
            }
        }

        event ProgressEventHandler IDtmContainerManagerBase.Progress
        {
            // Subscribing throws, which is why DtmContainerManager attaches progress handlers only
            // to managers that are not null objects.
            add
            {
                this.ThrowExceptionAlways();
            }

            remove
            {
                this.ThrowExceptionAlways();
            }
        }

        DtmContainerHolder IDtmContainerManagerBase.LoadDtm(Guid deviceIdentifier)
        {
            this.ThrowExceptionAlways();
            return null;
        }

        DtmContainerHolder IDtmContainerManagerBase.TryGetDtmContainer(Guid deviceIdentifier)
        {
            this.ThrowExceptionAlways();
            return null;
        }

        DtmContainerHolder IDtmContainerManagerBase.LoadDtmForGettingParent(Guid deviceIdentifier)
        {
            this.ThrowExceptionAlways();
            return null;
        }

        void IDtmContainerManagerBase.SetDtmOnline(Guid dtmIdentifier, ICommChannelContainer commChannelContainer, Fdt.Dtm.ConnectMode connectMode, Fdt.Dtm.DeviceTypeCheckMode deviceTypeCheckMode)
        {
            this.ThrowExceptionAlways();
        }

        void IDtmContainerManagerBase.SetDtmOffline(Guid dtmIdentifier, bool keepCacheForFasterReconstruction)
        {
            this.ThrowExceptionAlways();
        }

        public bool IsDtmBusy(Guid deviceIdentifier)
        {
            this.ThrowExceptionAlways();
            return false;
        }

        public void SetSystemGuiLabel(Guid deviceIdentifier)
        {
            this.ThrowExceptionAlways();
        }

        /// <summary>
        /// An empty body lets a culture change that is broadcast to every manager succeed.
        /// </summary>
        void IDtmContainerManagerBase.ChangeCulture(CultureInfo culture)
        {
        }

        void IDtmContainerManagerBase.CloseAllOpenUserInterfacesOfAllDtms(bool keepCacheForFasterReconstruction)
        {
        }

        void IDtmContainerManagerBase.DisposeAllDtms(bool keepCacheForFasterReconstruction)
        {
        }

        void IDtmContainerManagerBase.DisposeUnusedDtms(bool keepCacheForFasterReconstruction, IReadOnlyList<string> oldOrderStationKeys)
        {
        }

        void IDtmContainerManagerBase.DisposeDtm(Guid deviceIdentifier, bool keepCacheForFasterReconstruction, bool destructiveLoadWasDone)
        {
            // Unlike the bulk dispose members, disposing one specific device throws, because that
            // device belongs to a disabled version.
            this.ThrowExceptionAlways();
        }

        void IDtmContainerManagerBase.DisposeRequest(bool keepCacheForFasterReconstruction)
        {
        }

        public void CollectUnusedSiblings(ITopologyNode replacedNode)
        {
        }

        public StringBuilder SaveAllDtms(bool force, Action<string, int> saveCallBack)
        {
            // A new, empty builder, so callers can append to the result without a null check.
            return new StringBuilder();
        }

        /// <summary>
        /// Never returns normally; every call ends in one of the two throws.
        /// </summary>
        private void ThrowExceptionAlways()
        {
            // no version
            if (this.fdtMajorVersion == 0)
            {
                // Version 0 has no FDT runtime at all, so this case gets a plain
                // InvalidOperationException instead of the version-disabled exception.
                throw new InvalidOperationException(string.Format(CultureInfo.InvariantCulture, "Type `null object for FDT{0}', version 0 does not exist, but is needed by another version, otherwise the type should be removed from the Persistence assembly during the project update.", this.fdtMajorVersion));
            }

            // The version is passed to the exception as well as written into the message, so
            // handlers can tell which version is disabled.
            throw new FdtVersionDisabledException(null, string.Format(CultureInfo.InvariantCulture, "The FDT {0} interoperability is disabled, but an FDT {0} type was detected. To solve this problem you need to remove all FDT {0} type instances, delete the catalog, and re-import the catalog to generate the new project persistence assembly version.", this.fdtMajorVersion), this.fdtMajorVersion);
        }
    }
}
