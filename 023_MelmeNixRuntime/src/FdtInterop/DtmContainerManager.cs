/*
 * Routes each per-device DTM request to the container manager for that device's FDT major version
 * and fans bulk operations out to the managers of all enabled versions. The manager array is
 * indexed by version number, which the DTM list supplies for a device. Bulk work, counts and
 * progress use only the managers that are not DtmContainerManagerNullObject instances.
 * DisposeAllDtms relays progress from each manager through a ProgressEventAssembler into this
 * object's Progress event. DisposeRequest guards the whole shutdown with an interlocked flag.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using FdtInterop;
    using MelmeNix.DtmRuntime;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.FdtVersioning;
    using MelmeNix.Runtime.Utilities;
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Text;
    using System.Threading;

    internal class DtmContainerManager : BaseAspectsCore, IDtmContainerManager, IDtmContainerManagerBase, IDtmContainerManagerFdt1Extra
    {
        private readonly IDtmRuntimeProject project;
        private readonly IDtmRuntimeDtmList dtmList;
        private readonly InterlockedFlag disposeLock;
        /// <summary>
        /// Element n serves FDT major version n, and Fdt1, Fdt2 and Fdt3 read indices 1 to 3, so
        /// the factory must return at least four entries. Elements may be null objects, whose
        /// per-device members throw.
        /// </summary>
        private readonly IDtmContainerManagerBase[] dtmContainerManagers;
        /// <summary>
        /// The same managers with the null objects removed. Bulk operations, counts and progress
        /// subscriptions use this array so that disabled versions, whose events and state members
        /// throw, are never touched.
        /// </summary>
        private readonly IDtmContainerManagerBase[] busyDtmContainerManagers;
        private ProgressEventHandler progress;

        public DtmContainerManager(IBaseAspects aspects, IDtmRuntimeProject project, IEnvironment environment) : base(aspects)
        {
            this.project = project;
            this.dtmList = project.RuntimeDtmList;
            this.disposeLock = new InterlockedFlag();

            // Registered before the managers are created, so this instance is already in the
            // container while they are built.
            this.IocContainer.RegisterInstance<IDtmContainerManager>(this, false);

            this.dtmContainerManagers = this.IocContainer.Resolve<IDtmContainerManagersFactory>(true).CreateDtmContainerManagers(environment);
            this.busyDtmContainerManagers = this.dtmContainerManagers.Where(i => !(i is DtmContainerManagerNullObject)).ToArray();
        }

        public event ProgressEventHandler Progress
        {
            add
            {
                // Lock-free subscribe: the combined delegate is stored only if the field still
                // holds the value read; otherwise the loop retries with the newer value, so no
                // concurrent add or remove is lost.
                ProgressEventHandler expected;
                ProgressEventHandler current = this.progress;
                do
                {
                    expected = current;
                    ProgressEventHandler updated = (ProgressEventHandler)Delegate.Combine(expected, value);
                    current = Interlocked.CompareExchange<ProgressEventHandler>(ref this.progress, updated, expected);
                }
                while (!ReferenceEquals(current, expected));
            }

            remove
            {
                // Same compare-exchange loop as add, but with Delegate.Remove.
                ProgressEventHandler expected;
                ProgressEventHandler current = this.progress;
                do
                {
                    expected = current;
                    ProgressEventHandler updated = (ProgressEventHandler)Delegate.Remove(expected, value);
                    current = Interlocked.CompareExchange<ProgressEventHandler>(ref this.progress, updated, expected);
                }
                while (!ReferenceEquals(current, expected));
            }
        }

        public IDtmContainerManagerBase Fdt1 => this.dtmContainerManagers[1];

        public IDtmContainerManagerBase Fdt2 => this.dtmContainerManagers[2];

        public IDtmContainerManagerBase Fdt3 => this.dtmContainerManagers[3];

        /// <summary>
        /// Only managers of enabled versions are asked; this is false when there are none.
        /// </summary>
        public bool HasRunningDtm => this.busyDtmContainerManagers.Any(i => i.HasRunningDtm);

        /// <summary>
        /// Sum over enabled managers only, e.g. 3 containers in FDT1 and 5 in FDT2 give 8.
        /// </summary>
        public int DtmContainerCount => this.busyDtmContainerManagers.Sum(i => i.DtmContainerCount);

        private void OnProgress(ProgressEventArgs e)
        {
            // Copied to a local so that a concurrent unsubscribe between the null check and the
            // call cannot leave a null delegate to invoke.
            ProgressEventHandler progress = this.progress;
            if (progress != null)
            {
                progress(this, e);
            }
        }

        public void DisposeRequest(bool keepCacheForFasterReconstruction)
        {
            // If the flag was already set, another dispose request is running and this call
            // returns at once; the finally block clears the flag again so a later request can run.
            if (this.disposeLock.CheckAndSet())
            {
                return;
            }

            try
            {
                // All DTMs are disposed first, and only then does each manager get its own
                // DisposeRequest.
                this.DisposeAllDtms(keepCacheForFasterReconstruction);

                foreach (var container in this.busyDtmContainerManagers)
                {
                    container.DisposeRequest(keepCacheForFasterReconstruction);
                }
            }
            finally
            {
                this.disposeLock.Reset();
            }
        }

        public void DisposeAllDtms(bool keepCacheForFasterReconstruction)
        {
            // Each manager's current container count is handed over in busy-array order, and
            // handler i reports as index i, so the assembler can weight each manager's progress by
            // its share.
            var progressAssembler = new ProgressEventAssembler(this.busyDtmContainerManagers.Select(i => i.DtmContainerCount).ToArray());

            // Pass on aggregated event
            progressAssembler.Progress += delegate(object sender, ProgressEventArgs e) { this.OnProgress(e); };

            // Create Handlers
            ProgressEventHandler[] progressHandlers = new ProgressEventHandler[this.busyDtmContainerManagers.Length];
            for (int i = 0; i < this.busyDtmContainerManagers.Length; ++i)
            {
                // The loop variable is copied because every iteration of a C# for loop shares one
                // variable. Without the copy, each handler would see the final value, Length,
                // rather than its own index.
                int index = i;
                ProgressEventHandler handler = delegate(object sender, ProgressEventArgs e) { progressAssembler.OnProgress(index, sender, e); };
                this.busyDtmContainerManagers[i].Progress += handler;
                progressHandlers[i] = handler;
            }

            try
            {
                // Order matters: user interfaces are closed first, then top-level DTMs are taken
                // offline, and only then are the DTMs disposed inside each manager.
                this.CloseAllOpenUserInterfacesOfAllDtms(keepCacheForFasterReconstruction);
                this.SetAllDtmsOneOfflineAndClearCatalogCache(keepCacheForFasterReconstruction);

                foreach (var container in this.busyDtmContainerManagers)
                {
                    container.DisposeAllDtms(keepCacheForFasterReconstruction);
                }
            }
            finally
            {
                // Clear Handlers
                for (int i = 0; i < this.busyDtmContainerManagers.Length; ++i)
                {
                    // Removed in finally so that a failure during disposal does not leave these
                    // temporary handlers attached, where they would keep forwarding into this
                    // call's assembler.
                    this.busyDtmContainerManagers[i].Progress -= progressHandlers[i];
                }
            }
        }

        public void DisposeUnusedDtms(bool keepCacheForFasterReconstruction, IReadOnlyList<string> oldOrderStationKeys = null)
        {
            try
            {
                foreach (var container in this.busyDtmContainerManagers)
                {
                    container.DisposeUnusedDtms(keepCacheForFasterReconstruction, oldOrderStationKeys);
                }
            }
            finally
            {
                // The forced collection runs even when a manager throws.
                Utility.ForceGcAndWait();
            }
        }

        public void DisposeDtm(Guid deviceIdentifier, bool keepCacheForFasterReconstruction, bool destructiveLoadWasDone)
        {
            // For a device whose FDT version is disabled, the selected manager is a null object,
            // and the call throws FdtVersionDisabledException.
            var container = this.GetAppropriateManagerByGuid(deviceIdentifier);
            container.DisposeDtm(deviceIdentifier, keepCacheForFasterReconstruction, destructiveLoadWasDone);
        }

        public DtmContainerHolder LoadDtm(Guid deviceIdentifier)
        {
            var container = this.GetAppropriateManagerByGuid(deviceIdentifier);
            return container.LoadDtm(deviceIdentifier);
        }

        public bool IsDtmBusy(Guid deviceIdentifier)
        {
            var container = this.GetAppropriateManagerByGuid(deviceIdentifier);
            return container.IsDtmBusy(deviceIdentifier);
        }

        public void SetSystemGuiLabel(Guid deviceIdentifier)
        {
            var container = this.GetAppropriateManagerByGuid(deviceIdentifier);
            container.SetSystemGuiLabel(deviceIdentifier);
        }

        public DtmContainerHolder TryGetDtmContainer(Guid deviceIdentifier)
        {
            var container = this.GetAppropriateManagerByGuid(deviceIdentifier);
            return container.TryGetDtmContainer(deviceIdentifier);
        }

        public void SetDtmOnline(Guid dtmIdentifier, ICommChannelContainer commChannelContainer, Fdt.Dtm.ConnectMode connectMode, Fdt.Dtm.DeviceTypeCheckMode deviceTypeCheckMode)
        {
            var container = this.GetAppropriateManagerByGuid(dtmIdentifier);
            container.SetDtmOnline(dtmIdentifier, commChannelContainer, connectMode, deviceTypeCheckMode);
        }

        public void SetDtmOffline(Guid dtmIdentifier, bool keepCacheForFasterReconstruction)
        {
            var container = this.GetAppropriateManagerByGuid(dtmIdentifier);
            container.SetDtmOffline(dtmIdentifier, keepCacheForFasterReconstruction);
        }

        public IReadOnlyCollection<CommChannelInfo> GetDtmChannelInfos(Guid deviceIdentifier)
        {
            // The holder is disposed only after CommChannelInfos has been read from it, so the
            // reference is taken while the DTM is still loaded.
            using (var parentHolder = this.LoadDtmForGettingParent(deviceIdentifier))
            {
                return parentHolder.DtmContainer.CommChannelInfos;
            }
        }

        public DtmContainerHolder LoadDtmForGettingParent(Guid deviceIdentifier)
        {
            var container = this.GetAppropriateManagerByGuid(deviceIdentifier);
            return container.LoadDtmForGettingParent(deviceIdentifier);
        }

        public void ChangeCulture(CultureInfo culture)
        {
            if (culture == null)
            {
                throw new ArgumentNullException(nameof(culture));
            }

            this.UserInformation.Culture = culture;
            // Goes to every manager, including null objects, whose ChangeCulture does nothing, so
            // disabled versions do not make this throw.
            foreach (var container in this.dtmContainerManagers)
            {
                container.ChangeCulture(culture);
            }
        }

        public void CloseAllOpenUserInterfacesOfAllDtms(bool keepCacheForFasterReconstruction)
        {
            // Calls the FDT1 and FDT2 managers directly; for a disabled version this reaches the
            // null object's empty implementation.
            this.Fdt1.CloseAllOpenUserInterfacesOfAllDtms(keepCacheForFasterReconstruction);
            this.Fdt2.CloseAllOpenUserInterfacesOfAllDtms(keepCacheForFasterReconstruction);
        }

        private IDtmContainerManagerBase GetAppropriateManagerByGuid(Guid deviceIdentifier)
        {
            // The returned version is used as the array index without a range check, so a value
            // outside the array raises IndexOutOfRangeException.
            var fdtMajorVersion = this.dtmList.GetFdtMajorVersion(deviceIdentifier);
            return this.dtmContainerManagers[fdtMajorVersion];
        }

        private void SetAllDtmsOneOfflineAndClearCatalogCache(bool keepCacheForFasterReconstruction)
        {
            var topology = this.project.Topology;
            var dtmList = this.project.DTMs;

            // Only root nodes that are DTM nodes are considered here.
            var setOfflineNodes = topology.RootNodes.Where(i => i is IDTMTopologyNode).ToArray();

            foreach (var topNode in setOfflineNodes)
            {
                var topNodeId = topNode.NodeID;
                var listItem = dtmList[topNodeId];
                // Uses the enum's ordering: every state at or above online is taken offline
                // through the topology.
                if (listItem.DTMState >= DTMStateEnum.online)
                {
                    topology.SetDtmOffline(topNodeId, keepCacheForFasterReconstruction);
                }
            }
        }

        /// <summary>
        /// FDT1-only operation reached by a cast. When FDT1 is disabled, the null object's version
        /// does nothing.
        /// </summary>
        public void CollectUnusedSiblings(ITopologyNode replacedNode)
        {
            ((IDtmContainerManagerFdt1Extra)this.Fdt1).CollectUnusedSiblings(replacedNode);
        }

        public StringBuilder SaveAllDtms(bool force, Action<string, int> saveCallBack)
        {
            // When FDT1 is disabled, the null object returns an empty StringBuilder.
            return ((IDtmContainerManagerFdt1Extra)this.Fdt1).SaveAllDtms(force, saveCallBack);
        }
    }
}
