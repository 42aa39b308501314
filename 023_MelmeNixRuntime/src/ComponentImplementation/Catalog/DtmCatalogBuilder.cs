/*
 * Builds a DTM catalog dataset on a background STA thread by handing the work to one catalog
 * builder per runtime catalog, then pruning rows that no remaining device type uses. BuildCatalog
 * creates the builders and starts the thread. The thread seeds a fresh dataset and runs the
 * builders one after another, all sharing that dataset and a running DTM counter. It forwards
 * their progress and found-DTM events through DTMCatalogEvents, merges their found device types,
 * drops the ones not meant for the catalogue and removes orphaned rows. It ends by raising
 * BuildAllFinished with the dataset and the joined errors. Interrupt cancels the builders, and
 * Dispose disposes them and the container.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime.ComponentImplementation.Tools;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Tools;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime.ComponentImplementation.Catalog
{
    /// <summary>
    /// Runs on two threads: the caller's thread uses BuildCatalog, Interrupt and Dispose, while the
    /// worker thread fills the dataset and raises every event.
    /// </summary>
    internal class DtmCatalogBuilder : BaseAspectsCore, IDisposable
    {
        #region Construction

        /// <summary>
        /// The catalog builders receive this instance as their IBaseAspects, so they resolve
        /// services from the container set up here.
        /// </summary>
        public DtmCatalogBuilder(IBaseAspects baseAspects, DTMCatalogEvents catalogEvents)
            : base(baseAspects)
        {
            this.dtmCatalogEvents = catalogEvents;
            // The copy must be taken before the registration so that the self-registration lands
            // in this instance's own container rather than the one handed to the base; Dispose
            // disposes that copy.
            this.IocContainer = this.IocContainer.CreateCopy();
            this.IocContainer.RegisterInstance<IBaseAspects>(this, false);
        }

        #endregion Construction

        #region Public Events

        /// <summary>
        /// Subscribing and unsubscribing are lock-free because the event is raised from the worker
        /// thread while callers may subscribe from others: each accessor builds a new combined
        /// delegate and publishes it only if the field still holds the value it started from.
        /// </summary>
        public event EventHandler<BuildFinishedEventArgs> BuildAllFinished
        {
            add
            {
                EventHandler<BuildFinishedEventArgs> current = this.buildAllFinished;
                EventHandler<BuildFinishedEventArgs> expected;
                do
                {
                    expected = current;
                    EventHandler<BuildFinishedEventArgs> updated = (EventHandler<BuildFinishedEventArgs>)Delegate.Combine(expected, value);
                    // CompareExchange returns the value that was in the field before the call; if
                    // it differs from expected, another thread changed the list in between, so the
                    // loop retries with that newer value.
                    current = Interlocked.CompareExchange(ref this.buildAllFinished, updated, expected);
                }
                while (current != expected);
            }
            remove
            {
                EventHandler<BuildFinishedEventArgs> current = this.buildAllFinished;
                EventHandler<BuildFinishedEventArgs> expected;
                do
                {
                    expected = current;
                    EventHandler<BuildFinishedEventArgs> updated = (EventHandler<BuildFinishedEventArgs>)Delegate.Remove(expected, value);
                    current = Interlocked.CompareExchange(ref this.buildAllFinished, updated, expected);
                }
                while (current != expected);
            }
        }

        #endregion

        #region Implement IDisposable

        /// <summary>
        /// Builders are disposed before the container they resolved services from, and the list is
        /// cleared so a later Interrupt or Dispose finds nothing to act on.
        /// </summary>
        public void Dispose()
        {
            foreach (ICatalogBuilder catalogBuilder in this.catalogBuilders)
            {
                catalogBuilder.Dispose();
            }
            this.catalogBuilders.Clear();
            this.IocContainer.Dispose();
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Returns at once; the result arrives later through BuildAllFinished on the worker thread.
        /// Catalogs that return no builder are skipped, and each call replaces any earlier builder
        /// list.
        /// </summary>
        public void BuildCatalog(List<IDtmRuntimeCatalog> catalogList)
        {
            this.catalogBuilders = catalogList.Select(m => m.CreateCatalogBuilder(this)).Where(m => m != null).ToList();
            // The thread is a background thread, so it does not keep the process alive. It
            // inherits the caller's UI culture so that the resource messages it reports use the
            // caller's language.
            this.buildThread = new Thread(this.RunBuildCatalogThread)
            {
                Name = "Build DTM Catalog",
                IsBackground = true,
                CurrentUICulture = Thread.CurrentThread.CurrentUICulture
            };
            this.buildThread.SetApartmentState(ApartmentState.STA);
            this.buildThread.Start();
        }

        /// <summary>
        /// Only requests cancellation. The worker checks IsCancelled after each builder finishes
        /// and then returns without raising BuildAllFinished, so subscribers get no finish event
        /// for a cancelled build.
        /// </summary>
        public void Interrupt()
        {
            foreach (ICatalogBuilder catalogBuilder in this.catalogBuilders)
            {
                catalogBuilder.Cancel();
            }
        }

        #endregion

        #region Helper Methods

        private void ReportProgress(int progress, string message)
        {
            // Every progress report is tagged as BuildCatalog progress, and each one goes through
            // the shared DTMCatalogEvents rather than an event of this class.
            this.dtmCatalogEvents.OnProgress(this, new ProgressEventArgs(ProgressEventArgs.ProgressType.BuildCatalog, progress, message, true));
        }

        private void RaiseBuildAllFinished(DTMCatalogDataset ds, string error)
        {
            // The delegate is read once into a local, so an unsubscribe on another thread between
            // the null check and the call cannot leave a null delegate to invoke.
            EventHandler<BuildFinishedEventArgs> eventHandler = this.buildAllFinished;
            if (eventHandler == null)
            {
                return;
            }
            eventHandler(this, new BuildFinishedEventArgs(ds, error));
        }

        private void RaiseBeforeUpdated(FoundDtmDeviceTypesEventArgs args)
        {
            this.dtmCatalogEvents.OnBeforeUpdated(this, args);
        }

        private void RaiseFoundDtm(FoundDtmEventArgs args)
        {
            this.dtmCatalogEvents.OnFoundDtm(this, args);
        }

        private void RaiseFoundDtmCreated(FoundDtmCreatedEventArgs args)
        {
            this.dtmCatalogEvents.OnFoundDtmCreated(this, args);
        }

        private void RaiseFoundDtmLoaded(FoundDtmLoadedEventArgs args)
        {
            this.dtmCatalogEvents.OnFoundDtmLoaded(this, args);
        }

        private void RaiseDtmError(string dtmName, string error)
        {
            this.dtmCatalogEvents.OnDtmError(this, dtmName, error);
        }

        /// <summary>
        /// Maps a builder's own progress into the band after the 10 reported at the start: 0 gives
        /// 10, 50 gives 10 + 4250/100 = 52, and 95 gives 10 + 8075/100 = 90. Anything above 95 is
        /// clamped to 95, which keeps every builder report below the 96 used for the submit step.
        /// </summary>
        private int ScaleProgress(int progress)
        {
            if (progress > 95)
            {
                return 95;
            }
            return 10 + ((progress * 85) / 100);
        }

        private void OnCatalogBuilderDtmError(object sender, string dtmName, string error)
        {
            this.RaiseDtmError(dtmName, error);
        }

        /// <summary>
        /// Any exception is turned into a BuildAllFinished event with a null dataset and the
        /// exception message. This keeps the exception from escaping the thread method, which on a
        /// background thread would terminate the process.
        /// </summary>
        private void RunBuildCatalogThread()
        {
            try
            {
                this.BuildCatalogThread();
            }
            catch (Exception ex)
            {
                this.RaiseBuildAllFinished(null, ex.Message);
            }
        }

        private void BuildCatalogThread()
        {
            // A new dataset is created on every run, so nothing from an earlier build carries
            // over.
            this.catalogDataset = DtmCatalogBuilder.CreateCatalogDataset();
            string message = DTMCatalogResources.ProgressEventMessageCollectInstalledDtms;

            int progress = 0;
            
            ReportProgress(progress, message);

            // The total across all builders is handed to each builder so that its progress can be
            // measured against the whole set of installed DTMs rather than its own share.
            int installedDtmCount = this.catalogBuilders.Select(_ => _.InstalledDtmCount).Sum();

            ReportProgress(10, message);

            // Passed by reference, so each builder continues counting from wherever the previous
            // builder left it; for example, the second of two builders starts from the first
            // builder's final count, not from zero.
            int currentDtm = 0;
            foreach (ICatalogBuilder catalogBuilder in this.catalogBuilders)
            {
                // Handlers are attached just before each builder runs, and they lambda-wrap the
                // events so that every event is re-raised with this instance as sender.
                catalogBuilder.BuildProgress += new EventHandler<BuildProgressEventArgs>(
                    (o, e) =>
                        {
                            int scaledProgress = ScaleProgress(e.Progress);
                            string progressMessage = e.Message;
                            ReportProgress(scaledProgress, progressMessage);
                        });
                catalogBuilder.FoundDtm += (o, e) => this.RaiseFoundDtm(e);
                catalogBuilder.FoundDtmCreated += (o, e) => this.RaiseFoundDtmCreated(e);
                catalogBuilder.FoundDtmLoaded += (o, e) => this.RaiseFoundDtmLoaded(e);
                catalogBuilder.DtmError += this.OnCatalogBuilderDtmError;
                catalogBuilder.BuildCatalog(ref currentDtm, installedDtmCount, this.catalogDataset);
                // On cancellation the remaining builders are skipped. The dataset is left as
                // filled so far and is not pruned or reported.
                if (catalogBuilder.IsCancelled)
                {
                    return;
                }
            }

            // 96 lies above anything ScaleProgress can return, so this report always follows the
            // builders' own progress.
            int submitProgress = 96;
            ReportProgress(submitProgress, DTMCatalogResources.ProgressEventMessageSubmitChangesToDatabase);
            List<FoundDtmDeviceTypeInfo> foundDtmDeviceTypes = new List<FoundDtmDeviceTypeInfo>();
            // A builder that failed has no found device types (null): it adds only its errors below.
            foreach (var el in this.catalogBuilders.Where(m => m.FoundDtmDeviceTypes != null))
            {
                foundDtmDeviceTypes.AddRange(el.FoundDtmDeviceTypes);
            }
            // Device type rows are merged by ID; when two builders report the same key, the row of
            // the earlier builder is kept.
            Dictionary<int, DTMCatalogDataset.DeviceTypeRow> addedDeviceTypeRows = new Dictionary<int, DTMCatalogDataset.DeviceTypeRow>();
            foreach (var el in this.catalogBuilders.Where(m => m.FoundDtmDeviceTypes != null))
            {
                foreach (var ek in el.AddedDeviceTypeRows)
                {
                    if (!addedDeviceTypeRows.ContainsKey(ek.Key))
                    {
                        addedDeviceTypeRows.Add(ek.Key, ek.Value);
                    }
                }
            }
            // Subscribers get the full list of found device types before UpdateCatalog removes any
            // rows from the dataset.
            this.RaiseBeforeUpdated(new FoundDtmDeviceTypesEventArgs(foundDtmDeviceTypes.ToArray()));
            this.UpdateCatalog(foundDtmDeviceTypes.ToArray(), addedDeviceTypeRows);
            // Errors are gathered from every builder, including those whose FoundDtmDeviceTypes is
            // null.
            List<string> errors = new List<string>();
            foreach (ICatalogBuilder catalogBuilder in this.catalogBuilders)
            {
                errors.AddRange(catalogBuilder.Errors);
            }
            // With no errors this gives an empty string, not null, so a null error appears only on
            // the exception path.
            string err = string.Join(Environment.NewLine, errors);
            RaiseBuildAllFinished(this.catalogDataset, err);
        }

        /// <summary>
        /// Seeds the dataset with three protocol rows and one DTMType row for each DtmCategory
        /// name, so that builders can link to them. AcceptChanges marks these seeded rows as
        /// unchanged.
        /// </summary>
        private static DTMCatalogDataset CreateCatalogDataset()
        {
            DTMCatalogDataset dTMCatalogDataset = new DTMCatalogDataset();
            Guid protocolId = FdtCategories.ProfibusDpv0;
            if (DtmCatalogBuilder.FindProtocol(dTMCatalogDataset, protocolId) == null)
            {
                DTMCatalogDataset.ProtocolRow protocolRow = dTMCatalogDataset.Protocol.NewProtocolRow();
                protocolRow.ProtocolID = protocolId;
                // Format "D" renders the GUID as 32 hyphen-separated hex digits, which is the key
                // form passed to the name resolver.
                protocolRow.Name = HumanReadableNameResolver.GetWellKnownNameForBusCategory(protocolId.ToString("D"));
                dTMCatalogDataset.Protocol.AddProtocolRow(protocolRow);
            }
            protocolId = FdtCategories.ProfibusDpv1;
            if (DtmCatalogBuilder.FindProtocol(dTMCatalogDataset, protocolId) == null)
            {
                DTMCatalogDataset.ProtocolRow protocolRow = dTMCatalogDataset.Protocol.NewProtocolRow();
                protocolRow.ProtocolID = protocolId;
                protocolRow.Name = HumanReadableNameResolver.GetWellKnownNameForBusCategory(protocolId.ToString("D"));
                dTMCatalogDataset.Protocol.AddProtocolRow(protocolRow);
            }
            protocolId = FdtCategories.Hart;
            if (DtmCatalogBuilder.FindProtocol(dTMCatalogDataset, protocolId) == null)
            {
                DTMCatalogDataset.ProtocolRow protocolRow = dTMCatalogDataset.Protocol.NewProtocolRow();
                protocolRow.ProtocolID = protocolId;
                protocolRow.Name = HumanReadableNameResolver.GetWellKnownNameForBusCategory(protocolId.ToString("D"));
                dTMCatalogDataset.Protocol.AddProtocolRow(protocolRow);
            }
            // One DTMType row per enum name; the names themselves are the type keys used by
            // FindByType.
            string[] dtmCategories = Enum.GetNames(typeof(Fdt.Dtm.DtmCategory));
            foreach (string category in dtmCategories)
            {
                if (dTMCatalogDataset.DTMType.FindByType(category) == null)
                {
                    dTMCatalogDataset.DTMType.AddDTMTypeRow(category);
                }
            }
            dTMCatalogDataset.AcceptChanges();
            return dTMCatalogDataset;
        }

        private static DTMCatalogDataset.ProtocolRow FindProtocol(DTMCatalogDataset dataSet, Guid id)
        {
            return dataSet.Protocol.FindByProtocolID(id);
        }

        /// <summary>
        /// Removes device types flagged as not for the catalogue and collects the protocol and
        /// format IDs of the rest. It then prunes dependent tables: DTM infos before DTM vendors,
        /// because the vendor check reads the remaining DTM infos. The indexer throws if a found
        /// device type has no entry in deviceTypeRows, and that exception is reported by
        /// RunBuildCatalogThread.
        /// </summary>
        private void UpdateCatalog(IEnumerable<FoundDtmDeviceTypeInfo> foundDeviceTypes, Dictionary<int, DTMCatalogDataset.DeviceTypeRow> deviceTypeRows)
        {
            // Both dictionaries serve only as sets: each key maps to itself and only ContainsKey
            // is ever queried.
            Dictionary<Guid, Guid> guids = new Dictionary<Guid, Guid>();
            Dictionary<Guid, Guid> formatIds = new Dictionary<Guid, Guid>();
            foreach (FoundDtmDeviceTypeInfo foundDtmDeviceTypeInfo in foundDeviceTypes)
            {
                DTMCatalogDataset.DeviceTypeRow deviceTypeRow = deviceTypeRows[foundDtmDeviceTypeInfo.ID];
                if (!foundDtmDeviceTypeInfo.UseForDtmCatalogue)
                {
                    this.catalogDataset.DeviceType.RemoveDeviceTypeRow(deviceTypeRow);
                }
                else
                {
                    DtmCatalogBuilder.CollectProtocolIds(deviceTypeRow, guids);
                    DtmCatalogBuilder.CollectFormatIds(deviceTypeRow, formatIds);
                }
            }
            // Seeded protocols and DTM types that no kept device type refers to are removed here
            // as well.
            this.RemoveUnusedDtmInfos();
            this.RemoveUnusedDtmVendors();
            this.RemoveUnusedDeviceVendors();
            this.RemoveUnusedDtmTypes();
            this.RemoveUnusedProtocols(guids);
            this.RemoveUnusedDataSetFormats(formatIds);
            this.RemoveOrphanedDeviceClassifications();
            // Commits all removals, so the finished dataset carries no pending row states.
            this.catalogDataset.AcceptChanges();
        }

        /// <summary>
        /// Collects the device type's own format, if it has one, plus every supported format;
        /// duplicates are skipped.
        /// </summary>
        private static void CollectFormatIds(DTMCatalogDataset.DeviceTypeRow deviceTypeRow, Dictionary<Guid, Guid> formatIds)
        {
            DTMCatalogDataset.DataSetFormatRow dataSetFormatRow = deviceTypeRow.DataSetFormatRow;
            if (dataSetFormatRow != null)
            {
                Guid formatID = dataSetFormatRow.FormatID;
                if (!formatIds.ContainsKey(formatID))
                {
                    formatIds.Add(formatID, formatID);
                }
            }
            DTMCatalogDataset.SupportedDataSetFormatsRow[] supportedDataSetFormatsRows = deviceTypeRow.GetSupportedDataSetFormatsRows();
            for (int i = 0; i < supportedDataSetFormatsRows.Length; i++)
            {
                DTMCatalogDataset.SupportedDataSetFormatsRow supportedDataSetFormatsRow = supportedDataSetFormatsRows[i];
                Guid formatID2 = supportedDataSetFormatsRow.FormatID;
                if (!formatIds.ContainsKey(formatID2))
                {
                    formatIds.Add(formatID2, formatID2);
                }
            }
        }

        /// <summary>
        /// Collects both supported and required protocols, because a protocol that is only required
        /// must survive RemoveUnusedProtocols as well.
        /// </summary>
        private static void CollectProtocolIds(DTMCatalogDataset.DeviceTypeRow deviceTypeRow, Dictionary<Guid, Guid> guids)
        {
            DTMCatalogDataset.SupportedProtocolsRow[] supportedProtocolsRows = deviceTypeRow.GetSupportedProtocolsRows();
            for (int i = 0; i < supportedProtocolsRows.Length; i++)
            {
                DTMCatalogDataset.SupportedProtocolsRow supportedProtocolsRow = supportedProtocolsRows[i];
                Guid protocolID = supportedProtocolsRow.ProtocolID;
                if (!guids.ContainsKey(protocolID))
                {
                    guids.Add(protocolID, protocolID);
                }
            }
            DTMCatalogDataset.RequiredProtocolsRow[] requiredProtocolsRows = deviceTypeRow.GetRequiredProtocolsRows();
            for (int j = 0; j < requiredProtocolsRows.Length; j++)
            {
                DTMCatalogDataset.RequiredProtocolsRow requiredProtocolsRow = requiredProtocolsRows[j];
                Guid protocolID2 = requiredProtocolsRow.ProtocolID;
                if (!guids.ContainsKey(protocolID2))
                {
                    guids.Add(protocolID2, protocolID2);
                }
            }
        }

        /// <summary>
        /// The rows are copied to an array first because removing rows while enumerating the
        /// table's Rows collection would break the enumeration. A vendor is kept when any remaining
        /// device type has exactly the same Vendor string.
        /// </summary>
        private void RemoveUnusedDeviceVendors()
        {
            DTMCatalogDataset.DeviceVendorRow[] rows = new DTMCatalogDataset.DeviceVendorRow[this.catalogDataset.DeviceVendor.Rows.Count];
            this.catalogDataset.DeviceVendor.Rows.CopyTo(rows, 0);
            foreach (DTMCatalogDataset.DeviceVendorRow deviceVendorRow in rows)
            {
                string name = deviceVendorRow.Name;
                var list =
                        from x in this.catalogDataset.DeviceType
                        where x.Vendor == name
                        select x;
                // An empty result means no device type names this vendor.
                if (list.ToList().Count == 0)
                {
                    this.catalogDataset.DeviceVendor.RemoveDeviceVendorRow(deviceVendorRow);
                }
            }
        }

        /// <summary>
        /// Any protocol whose ID was not collected from a kept device type is removed, including
        /// the seeded ones.
        /// </summary>
        private void RemoveUnusedProtocols(Dictionary<Guid, Guid> protocolIds)
        {
            DTMCatalogDataset.ProtocolRow[] rows = new DTMCatalogDataset.ProtocolRow[this.catalogDataset.Protocol.Rows.Count];
            this.catalogDataset.Protocol.Rows.CopyTo(rows, 0);
            foreach (DTMCatalogDataset.ProtocolRow protocolRow in rows)
            {
                if (!protocolIds.ContainsKey(protocolRow.ProtocolID))
                {
                    this.catalogDataset.Protocol.RemoveProtocolRow(protocolRow);
                }
            }
        }

        /// <summary>
        /// DTM infos left without any device type row, for example after UpdateCatalog removed
        /// their only device types, are dropped.
        /// </summary>
        private void RemoveUnusedDtmInfos()
        {
            DTMCatalogDataset.DTMInfoRow[] rows = new DTMCatalogDataset.DTMInfoRow[this.catalogDataset.DTMInfo.Rows.Count];
            this.catalogDataset.DTMInfo.Rows.CopyTo(rows, 0);
            foreach (DTMCatalogDataset.DTMInfoRow dTMInfoRow in rows)
            {
                DTMCatalogDataset.DeviceTypeRow[] deviceTypeRows = dTMInfoRow.GetDeviceTypeRows();
                if (deviceTypeRows == null || deviceTypeRows.Length == 0)
                {
                    this.catalogDataset.DTMInfo.RemoveDTMInfoRow(dTMInfoRow);
                }
            }
        }

        /// <summary>
        /// Must run after RemoveUnusedDtmInfos, since it keeps a vendor only if some remaining DTM
        /// info uses the same vendor name.
        /// </summary>
        private void RemoveUnusedDtmVendors()
        {
            DTMCatalogDataset.DTMVendorRow[] rows = new DTMCatalogDataset.DTMVendorRow[this.catalogDataset.DTMVendor.Rows.Count];
            this.catalogDataset.DTMVendor.Rows.CopyTo(rows, 0);
            foreach (DTMCatalogDataset.DTMVendorRow dTMVendorRow in rows)
            {
                string name = dTMVendorRow.Name;
                var list =
                        from x in this.catalogDataset.DTMInfo
                        where x.Vendor == name
                        select x;
                if (list.ToList().Count == 0)
                {
                    this.catalogDataset.DTMVendor.RemoveDTMVendorRow(dTMVendorRow);
                }
            }
        }

        /// <summary>
        /// Unlike RemoveUnusedDtmInfos there is no null check here; a DTM type is removed when it
        /// has no device type rows.
        /// </summary>
        private void RemoveUnusedDtmTypes()
        {
            DTMCatalogDataset.DTMTypeRow[] rows = new DTMCatalogDataset.DTMTypeRow[this.catalogDataset.DTMType.Rows.Count];
            this.catalogDataset.DTMType.Rows.CopyTo(rows, 0);
            foreach (DTMCatalogDataset.DTMTypeRow dTMTypeRow in rows)
            {
                DTMCatalogDataset.DeviceTypeRow[] deviceTypeRows = dTMTypeRow.GetDeviceTypeRows();
                if (deviceTypeRows.Length == 0)
                {
                    this.catalogDataset.DTMType.RemoveDTMTypeRow(dTMTypeRow);
                }
            }
        }

        /// <summary>
        /// Formats are kept only if some kept device type uses them as its own format or lists them
        /// as supported.
        /// </summary>
        private void RemoveUnusedDataSetFormats(Dictionary<Guid, Guid> formatIds)
        {
            DTMCatalogDataset.DataSetFormatRow[] rows = new DTMCatalogDataset.DataSetFormatRow[this.catalogDataset.DataSetFormat.Rows.Count];
            this.catalogDataset.DataSetFormat.Rows.CopyTo(rows, 0);
            foreach (DTMCatalogDataset.DataSetFormatRow dataSetFormatRow in rows)
            {
                if (!formatIds.ContainsKey(dataSetFormatRow.FormatID))
                {
                    this.catalogDataset.DataSetFormat.RemoveDataSetFormatRow(dataSetFormatRow);
                }
            }
        }

        /// <summary>
        /// Removes classification rows whose parent device type row cannot be found, which runs
        /// last so that it sees the result of every earlier removal.
        /// </summary>
        private void RemoveOrphanedDeviceClassifications()
        {
            DTMCatalogDataset.DeviceClassificationRow[] rows = new DTMCatalogDataset.DeviceClassificationRow[this.catalogDataset.DeviceClassification.Rows.Count];
            this.catalogDataset.DeviceClassification.Rows.CopyTo(rows, 0);
            foreach (DTMCatalogDataset.DeviceClassificationRow deviceClassificationRow in rows)
            {
                DTMCatalogDataset.DeviceTypeRow deviceTypeRow = deviceClassificationRow.DeviceTypeRow;
                if (deviceTypeRow == null)
                {
                    this.catalogDataset.DeviceClassification.RemoveDeviceClassificationRow(deviceClassificationRow);
                }
            }
        }
        #endregion

        // Attributes
        private readonly DTMCatalogEvents dtmCatalogEvents;
        /// <summary>
        /// Written only by the worker thread during a build and handed out through
        /// BuildAllFinished.
        /// </summary>
        private DTMCatalogDataset catalogDataset;
        private Thread buildThread;
        /// <summary>
        /// Starts empty so that Interrupt or Dispose before BuildCatalog has nothing to iterate.
        /// </summary>
        private List<ICatalogBuilder> catalogBuilders = new List<ICatalogBuilder>();
        /// <summary>
        /// Backing delegate for BuildAllFinished, updated only through the compare-exchange loops
        /// in the accessors.
        /// </summary>
        private EventHandler<BuildFinishedEventArgs> buildAllFinished;

    }
}
