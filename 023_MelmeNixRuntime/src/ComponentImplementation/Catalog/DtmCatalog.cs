/*
 * Keeps one in-memory catalog dataset that queries read, Update rebuilds and Save writes back.
 * Load fills it from the catalog record, either as a stream or as an XML string. The query methods
 * select rows with ADO.NET filter and sort expressions and turn the typed rows into entry objects
 * through the catalog data factory. Update hands the work to a DtmCatalogBuilder, whose
 * BuildAllFinished callback swaps in the new dataset and raises the events. Save writes data,
 * icons and bitmaps under a record lock and a named mutex, then tells the runtime frame so that
 * other instances can raise Changed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.FdtVersioning;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;
using DtmInteropFactory = MelmeNix.DtmInterop.DtmInteropFactory;
using RuntimeUtility = MelmeNix.Runtime.Utilities.Utility;

#pragma warning disable 0419

// ReSharper disable once CheckNamespace
namespace MelmeNix.Runtime.ComponentImplementation.Catalog
{
    internal partial class DtmCatalog : BaseAspectsCore, IDTMCatalog, IDisposable, IDtmCatalogFdt2, IDtmCatalogFdt3
    {
        /// <summary>
        /// A named Mutex can be opened by every instance and by any process that uses the same
        /// name. Save holds it while it writes the dataset, the icons and the bitmaps, so those
        /// writes do not interleave with another writer's.
        /// </summary>
        private static readonly Mutex s_accessMutex = new Mutex(false, "FDT_Runtime_Catalog_Access_Mutex");
        private readonly RuntimeFrame m_RuntimeFrame;
        /// <summary>
        /// Save passes this id to the runtime frame. OnCatalogUpdated compares against it so that
        /// an instance does not get a Changed event for its own save.
        /// </summary>
        private readonly string m_instanceId;
        /// <summary>
        /// Turns typed dataset rows into entry objects for every query. It is resolved before the
        /// container is replaced, so it comes from the container supplied by baseAspects.
        /// </summary>
        private readonly IDtmCatalogData m_DtmCatalogData;
        private readonly DTMCatalogEvents m_Events;

        /// <summary>
        /// The list of runtime catalogs that Update hands to the builder.
        /// </summary>
        private List<IDtmRuntimeCatalog> m_DtmCatalogList;
        /// <summary>
        /// Load calls these version-specific catalogs through a null-conditional, so a missing one
        /// is skipped there. The forwarding members below call them directly.
        /// </summary>
        private IDtmCatalogFdt2 m_DtmCatalogFdt2;
        private IDtmCatalogFdt3 m_DtmCatalogFdt3;

        /// <summary>
        /// Set only while an update runs. It is detached, disposed and cleared when the build
        /// finishes.
        /// </summary>
        private DtmCatalogBuilder m_dtmCatalogBuilder;
        /// <summary>
        /// Update refuses to start while this is Updating. StopUpdate acts only in that state, and
        /// Dispose sets Disposed.
        /// </summary>
        private CatalogState m_state = CatalogState.Idle;
        /// <summary>
        /// Every query reads this dataset. A successful build replaces it, and Load(string) clears
        /// and refills it in place.
        /// </summary>
        private DTMCatalogDataset m_OemFdtDataSet;
        /// <summary>
        /// Stays null when no environment is given or the environment has no database adapter.
        /// </summary>
        private IDTMCatalogRecord2 m_Record;
        /// <summary>
        /// Set by Load. Save throws when it is ReadOnly.
        /// </summary>
        private DataAccessModeEnum m_accessMode;

        /// <summary>
        /// Resolves the data factory first, then works on a copied container so that the
        /// environment and the matching manager are registered there. A matching manager is created
        /// only when the container has none, with this catalog passed for both arguments.
        /// </summary>
        public DtmCatalog(
            IBaseAspects baseAspects,
            RuntimeFrame runtimeFrame,
            string instanceId,
            MelmeNix.Runtime.Callbacks.IEnvironment environment,
            ILogEventListener logEventListener)
            : base(baseAspects)
        {
            m_Events = new DTMCatalogEvents();
            m_RuntimeFrame = runtimeFrame;

            // The true argument is passed to the container's Resolve for the data factory.
            m_DtmCatalogData = base.IocContainer.Resolve<IDtmCatalogData>(true);
            m_instanceId = instanceId;

            if (environment != null)
            {
                IDBAdapter2 dbAdapter = environment.Database;
                if (dbAdapter != null)
                {
                    m_Record = dbAdapter.GetDtmCatalogRecord();
                }
            }

            // Left null when no listener is supplied.
            EventLoggingAspect = logEventListener != null ? new EventLoggingAspect(logEventListener) : null;

            // Every registration after this line goes into the container returned by CreateCopy,
            // which replaces the one the data factory came from.
            base.IocContainer = base.IocContainer.CreateCopy();

            if (environment != null)
            {
                base.IocContainer.RegisterInstance(environment);
            }

            // A manager already registered in the container is kept. A new one is created only
            // when the container has none.
            if (!base.IocContainer.IsRegistered<MelmeNix.DtmInterop.IDeviceMatchingManager>())
            {
                var deviceMatchingManager = DtmInteropFactory.CreateDeviceMatchingManager(this, this);

                base.IocContainer.RegisterInstance(deviceMatchingManager);
            }
        }

        public string InstanceId => m_instanceId;

        IDtmCatalogEvents IDTMCatalog.Events => m_Events;

        /// <summary>
        /// Serializes the current dataset to an XML string. Any failure comes back as an
        /// ApplicationException with the original as the inner exception.
        /// </summary>
        string IDTMCatalog.DTMCatalogData
        {
            get
            {
                try
                {
                    return m_OemFdtDataSet.GetXml();
                }
                catch (Exception ex)
                {
                    throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionRetrievingDtmCatalogDatasetFailed, ex);
                }
            }
        }

        /// <summary>
        /// Builds a fresh verifier list on each read and returns true as soon as one verifier
        /// reports a change. An empty list gives false.
        /// </summary>
        bool IDTMCatalog.DTMInstallationChanged
        {
            get
            {
                IDtmRuntimeFactories catalogFactory = base.IocContainer.Resolve<IDtmRuntimeFactories>(true);

                List<ICatalogVerifier> m_verifierList = catalogFactory.CreateCatalogVerifier(this);

                return m_verifierList.Any(verifier => verifier.IsDtmChanged(m_OemFdtDataSet));
            }
        }

        /// <summary>
        /// Resets the dataset, records the access mode and reads the record. If the record holds
        /// nothing, it returns early with the empty dataset, and icons, bitmaps and the version
        /// catalogs are not loaded. Any exception during loading resets the dataset again and is
        /// not rethrown, so a corrupt record leaves an empty catalog with the chosen access mode.
        /// </summary>
        public void Load(DataAccessModeEnum accessMode)
        {
            InitializeDataset();

            m_accessMode = accessMode;
            // Only ReadOnly blocks Save. ReadPersistent is therefore treated like ReadWrite from
            // here on.
            if (m_accessMode == DataAccessModeEnum.ReadPersistent)
            {
                m_accessMode = DataAccessModeEnum.ReadWrite;
            }

            try
            {
                var result = LoadCatalog();

                // False means the record had no catalog data. The dataset stays as
                // InitializeDataset left it.
                if (!result)
                {
                    return;
                }

                // Icons are read only after the catalog rows loaded, so they attach to a filled
                // dataset.
                var icons = m_Record.LoadIcons();
                if (icons != null)
                {
                    m_OemFdtDataSet.StoreIcons(icons);
                }

                // Only records that implement IDtmCatalogRecord3 carry bitmap information. Other
                // records leave the dataset without it.
                if (m_Record is IDtmCatalogRecord3 bitmapPersistence)
                {
                    var bitmapInfo = bitmapPersistence.LoadBitmapInfo();
                    m_OemFdtDataSet.SetBitmapInfo(bitmapInfo);
                }

                // load fdt version specific catalogs:
                m_DtmCatalogFdt2?.Load();
                // The FDT2 catalog loads before the FDT3 catalog.
                m_DtmCatalogFdt3?.Load();
            }
            catch (Exception)
            {
                // If the current catalog is corrupted we have
                // to create an empty new catalog.
                InitializeDataset();
            }
        }

        /// <summary>
        /// Replaces the dataset contents with an XML string. It does not change the access mode,
        /// icons or bitmaps. XmlReadMode is left at its default here, unlike the record loaders,
        /// which pass IgnoreSchema. A null string makes the StringReader throw
        /// ArgumentNullException.
        /// </summary>
        public void Load(string catalog)
        {
            // Remove all data from the memory based catalog first.
            m_OemFdtDataSet.Clear();

            // Load the catalog from XML-string.
            using (var stringReader = new StringReader(catalog))
            {
                // The data goes into the existing dataset object, so references to it stay valid.
                m_OemFdtDataSet.ReadXml(stringReader);
            }
        }

        /// <summary>
        /// Both this method and the explicit IDisposable.Dispose go through Dispose(true).
        /// </summary>
        public virtual void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Shows the pattern the table queries share. DataTable.Select applies the filter and sort;
        /// an empty filter returns all rows. The DataRow array is copied into a typed row array for
        /// the factory. A malformed expression, or a failure in the factory, is rethrown as an
        /// ApplicationException with the cause attached.
        /// </summary>
        IDtmInfoEntry[] IDTMCatalog.DTMInfoQuery(string filterExpression, string sortExpression)
        {
            try
            {
                var rows = m_OemFdtDataSet.DTMInfo.Select(filterExpression, sortExpression);

                // Select returns DataRow[], but the factory takes typed rows, so each row is
                // copied into an array of the table's row type.
                var infoRows = new DTMCatalogDataset.DTMInfoRow[rows.Length];
                rows.CopyTo(infoRows, 0);

                IDtmInfoEntry[] infoEntries = m_DtmCatalogData.CreateDtmInfos(infoRows);

                return infoEntries;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDtmInfoFailed, ex);
            }
        }

        /// <summary>
        /// Same select, copy and convert steps as DTMInfoQuery, on the DTMType table.
        /// </summary>
        IDtmTypeEntry[] IDTMCatalog.DTMTypeQuery(string filterExpression, string sortExpression)
        {
            try
            {
                var typeRows = m_OemFdtDataSet.DTMType.Select(filterExpression, sortExpression);
                var rows = new DTMCatalogDataset.DTMTypeRow[typeRows.Length];
                typeRows.CopyTo(rows, 0);

                IDtmTypeEntry[] infoRows = m_DtmCatalogData.CreateDtmTypeInfos(rows);

                return infoRows;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDtmTypeFailed, ex);
            }
        }

        /// <summary>
        /// Same pattern on the DTMVendor table.
        /// </summary>
        IDtmVendorEntry[] IDTMCatalog.DTMVendorQuery(string filterExpression, string sortExpression)
        {
            try
            {
                var vendorRows = m_OemFdtDataSet.DTMVendor.Select(filterExpression, sortExpression);
                var rows = new DTMCatalogDataset.DTMVendorRow[vendorRows.Length];
                vendorRows.CopyTo(rows, 0);

                IDtmVendorEntry[] infoRows = m_DtmCatalogData.CreateDtmVendorInfos(rows);

                return infoRows;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDtmVendorFailed, ex);
            }
        }

        /// <summary>
        /// Same pattern on the DataSetFormat table.
        /// </summary>
        IDataSetFormatEntry[] IDTMCatalog.DataSetFormatQuery(string filterExpression, string sortExpression)
        {
            try
            {
                var datasetFormatRows = m_OemFdtDataSet.DataSetFormat.Select(filterExpression, sortExpression);
                var rows = new DTMCatalogDataset.DataSetFormatRow[datasetFormatRows.Length];
                datasetFormatRows.CopyTo(rows, 0);

                IDataSetFormatEntry[] infoRows = m_DtmCatalogData.CreateDataSetFormatInfos(rows);

                return infoRows;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDatasetFormatFailed, ex);
            }
        }

        /// <summary>
        /// Same pattern on the DeviceClassification table.
        /// </summary>
        IDeviceClassificationEntry[] IDTMCatalog.DeviceClassificationQuery(string filterExpression, string sortExpression)
        {
            try
            {
                var selectedRows = m_OemFdtDataSet.DeviceClassification.Select(filterExpression, sortExpression);
                var rows = new DTMCatalogDataset.DeviceClassificationRow[selectedRows.Length];
                selectedRows.CopyTo(rows, 0);

                IDeviceClassificationEntry[] infoRows = m_DtmCatalogData.CreateDeviceClassificationInfos(rows);

                return infoRows;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDeviceClassificationFailed, ex);
            }
        }

        /// <summary>
        /// Runs the classification query at once, then groups the entries by Classification.
        /// GroupBy is deferred, so the grouping itself happens when the caller enumerates the
        /// result, outside this try block.
        /// </summary>
        IEnumerable<IGrouping<string, IDeviceClassificationEntry>> IDTMCatalog.DeviceClassificationGroupedByClassificationQuery(string filterExpression, string sortExpression)
        {
            try
            {
                // This query already wraps its errors in an ApplicationException, so a failure
                // here reaches the caller as an ApplicationException inside another one.
                var queryResult = ((IDTMCatalog)this).DeviceClassificationQuery(filterExpression, sortExpression);

                var result = queryResult.GroupBy(x => x.Classification);
                return result;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDeviceClassificationFailed, ex);
            }
        }

        /// <summary>
        /// Public, unlike the other queries. The protocol identification helpers below call it
        /// directly with their protocol filters.
        /// </summary>
        public IDeviceIdentificationEntry[] DeviceIdentificationQuery(string filterExpression, string sortExpression)
        {
            try
            {
                var selectedRows = m_OemFdtDataSet.DeviceIdentification.Select(filterExpression, sortExpression);
                var rows = new DTMCatalogDataset.DeviceIdentificationRow[selectedRows.Length];
                selectedRows.CopyTo(rows, 0);

                IDeviceIdentificationEntry[] infoRows = m_DtmCatalogData.CreateDeviceIdentificationInfos(rows);

                return infoRows;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDeviceIdentificationFailed, ex);
            }
        }

        /// <summary>
        /// Finds device types that support a format. It selects SupportedDataSetFormats rows whose
        /// format id matches and passes them to the factory. The filter is formatted with the
        /// invariant culture so that the Guid text does not depend on the current culture.
        /// </summary>
        IDeviceTypeInfoEntry[] IDTMCatalog.DeviceTypeSupportingDataSetFormatQuery(Guid formatId)
        {
            try
            {
                // format table entries can be referenced by multiple device types:
                string filterExpression = string.Format(CultureInfo.InvariantCulture, IdentAttribute.FormatIDentPropertyFilter, formatId);
                var selectedRows = m_OemFdtDataSet.SupportedDataSetFormats.Select(filterExpression, string.Empty);

                var rows = new DTMCatalogDataset.SupportedDataSetFormatsRow[selectedRows.Length];
                selectedRows.CopyTo(rows, 0);

                IDeviceTypeInfoEntry[] infoRows = m_DtmCatalogData.CreateDeviceTypeInfos(rows);
                return infoRows;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDeviceTypeBySupportingDatasetFormatFailed, ex);
            }
        }

        /// <summary>
        /// Gathers every identification entry for the device's protocol, then asks a new matching
        /// manager to match the device against them. useDeviceTypeMatching is passed through
        /// unchanged.
        /// </summary>
        MatchingDeviceResult[] IDTMCatalog.DeviceTypesMatchingDeviceIdentQuery(IGeneralDeviceIdentificationInfo deviceIdentification, bool useDeviceTypeMatching)
        {
            if (deviceIdentification == null)
            {
                throw new ArgumentNullException(nameof(deviceIdentification));
            }

            var identifications = GetAllIdentFromProtocol(deviceIdentification);

            var matchingManager = GetMatchingManager();

            var result = matchingManager.GetMatches(deviceIdentification, identifications, useDeviceTypeMatching);

            return result.ToArray();
        }

        /// <summary>
        /// Returns only device types whose FDT major version is enabled in the runtime factories.
        /// For example, an entry with FdtVersion 2.1 is kept only if IsFdtVersionEnabled(2) returns
        /// true.
        /// </summary>
        IDeviceTypeInfoEntry[] IDTMCatalog.DeviceTypeQuery(string filterExpression, string sortExpression)
        {
            try
            {
                var selectedRows = m_OemFdtDataSet.DeviceType.Select(filterExpression, sortExpression);
                var rows = new DTMCatalogDataset.DeviceTypeRow[selectedRows.Length];
                selectedRows.CopyTo(rows, 0);

                var infoRows = m_DtmCatalogData.CreateDeviceTypeInfos(rows);

                // Resolved again on each call instead of being cached.
                IDtmRuntimeFactories catalogFactory = base.IocContainer.Resolve<IDtmRuntimeFactories>(true);

                var fdtVersionDeviceInfoEntries = infoRows.Where(agg => catalogFactory.IsFdtVersionEnabled(agg.FdtVersion.Major))
                                                          .ToArray();

                return fdtVersionDeviceInfoEntries;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDeviceTypeFailed, ex);
            }
        }

        /// <summary>
        /// Finds the protocol entries for the bus category's protocol id. Depending on
        /// CommunicationType, it collects the devices that require the protocol or the devices that
        /// support it. Results from several matching protocol entries are appended without removing
        /// duplicates.
        /// </summary>
        IDeviceTypeInfoEntry[] IDTMCatalog.DeviceTypeByProtocolQuery(Fdt.BusCategory busCategory)
        {
            if (busCategory == null)
            {
                throw new ArgumentNullException(nameof(busCategory));
            }

            var allDeviceTypes = new List<IDeviceTypeInfoEntry>();

            var protocolId = busCategory.ProtocolId;
            var filterExpression = string.Concat(IdentAttribute.ProtocolIDentPropertyFilter, protocolId, IdentAttribute.ProtocolIDentPropertyFilter2);

            // Going through ProtocolQuery means a bad filter is traced and raised as a
            // RuntimeFrameException rather than an ApplicationException.
            var protocolEntries = ((IDTMCatalog)this).ProtocolQuery(filterExpression, string.Empty);

            foreach (var protocolEntry in protocolEntries)
            {
                IDeviceTypeInfoEntry[] deviceTypes = null;
                switch (busCategory.CommunicationType)
                {
                    case Fdt.BusCategory.CategoryType.RequiredCommunicator:
                        deviceTypes = protocolEntry.DevicesRequiringProtocol; // requires
                        break;
                    case Fdt.BusCategory.CategoryType.SupportedCommunicator:
                        deviceTypes = protocolEntry.DevicesSupportingProtocol; // supports
                        break;
                }

                // Stays null for any other category type, so such entries add nothing.
                if (deviceTypes != null)
                {
                    allDeviceTypes.AddRange(deviceTypes);
                }
            }

            return allDeviceTypes.ToArray();
        }

        /// <summary>
        /// Selects DataSetFormat rows with the given id and follows each row's child relation to
        /// its device type rows. Rows with no device types add nothing, and an empty result is
        /// returned as an empty array.
        /// </summary>
        IDeviceTypeInfoEntry[] IDTMCatalog.DeviceTypeUsingDataSetFormatQuery(Guid formatId)
        {
            try
            {
                // format table entries can be referenced by multiple device types:
                string filterExpression = string.Format(CultureInfo.InvariantCulture, IdentAttribute.FormatIDentPropertyFilter, formatId);
                var selectedRows = m_OemFdtDataSet.DataSetFormat.Select(filterExpression, string.Empty);

                var rows = new DTMCatalogDataset.DataSetFormatRow[selectedRows.Length];
                selectedRows.CopyTo(rows, 0);

                List<IDeviceTypeInfoEntry> deviceTypes = new List<IDeviceTypeInfoEntry>();
                foreach (var row in rows)
                {
                    deviceTypes.AddRange(m_DtmCatalogData.CreateDeviceTypeInfos(row.GetDeviceTypeRows()));
                }

                // Array.Empty returns a shared empty instance instead of allocating a new array.
                return deviceTypes.Count == 0 ? Array.Empty<IDeviceTypeInfoEntry>() : deviceTypes.ToArray();
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDeviceTypeByDatasetFormatFailed, ex);
            }
        }

        IDeviceVendorEntry[] IDTMCatalog.DeviceVendorQuery(string filterExpression, string sortExpression)
        {
            try
            {
                var selectedRows = m_OemFdtDataSet.DeviceVendor.Select(filterExpression, sortExpression);
                var rows = new DTMCatalogDataset.DeviceVendorRow[selectedRows.Length];
                selectedRows.CopyTo(rows, 0);

                IDeviceVendorEntry[] infoRows = m_DtmCatalogData.CreateDeviceVendorInfos(rows);

                return infoRows;
            }
            catch (Exception ex)
            {
                throw new ApplicationException(RuntimeFrameResources.ApplicationExceptionQueryDeviceVendorFailed, ex);
            }
        }

        void IDisposable.Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Traces the filter expression before selecting. Any failure, typically an invalid ADO.NET
        /// expression, is rethrown as a RuntimeFrameException that asks for a valid expression.
        /// </summary>
        IProtocolEntry[] IDTMCatalog.ProtocolQuery(string filterExpression, string sortExpression)
        {
            try
            {
                this.LogEvent(LogEventTypeEnum.Trace, RuntimeFrameResources.PerformDtmCatalogQueryForProtocol, filterExpression);

                var selectedRows = m_OemFdtDataSet.Protocol.Select(filterExpression, sortExpression);
                var rows = new DTMCatalogDataset.ProtocolRow[selectedRows.Length];
                selectedRows.CopyTo(rows, 0);

                IProtocolEntry[] infoRows = m_DtmCatalogData.CreateProtocolInfos(rows);

                return infoRows;
            }
            catch (Exception ex)
            {
                string message = RuntimeFrameResources.RuntimeFrameExceptionProvideValidAdoDotNetExpression;
                throw new RuntimeFrameException(this, message, ex);
            }
        }

        /// <summary>
        /// Bitmaps exist only in records that implement IDtmCatalogRecord3. Other records fail with
        /// RuntimeEnvironmentException before anything is read. The image is addressed by the DTM
        /// id together with the type name, and load errors are wrapped in a RuntimeFrameException.
        /// </summary>
        Bitmap IDTMCatalog.LoadDtmBitmap(Guid id, string typeName)
        {
            var record = m_Record as IDtmCatalogRecord3;
            if (record == null)
            {
                throw new RuntimeEnvironmentException(this, "Bitmap persistence is only supported by fdt database version > 2.");
            }

            var imageId = new FdtImageId(id, typeName);

            try
            {
                return record.LoadBitmap(imageId);
            }
            catch (Exception ex)
            {
                throw new RuntimeFrameException(this, "Error while loading requested DTM catalog bitmap!", ex);
            }
        }

        /// <summary>
        /// Runs in this order: check the access mode, force a collection, lock the record, hold the
        /// named mutex while writing the data, icons and bitmaps, release the mutex, then notify
        /// the runtime frame. The frame is notified only when every write succeeded. The finally
        /// block unlocks only a lock this call took and ignores errors from Unlock.
        /// </summary>
        void IDTMCatalog.Save()
        {
            // Only ReadOnly blocks saving.
            if (m_accessMode.Equals(DataAccessModeEnum.ReadOnly))
            {
                throw new InvalidDataAccessModeException(this, DTMCatalogResources.InvalidDataAccessModeExceptionDtmCatalogSaveInvalidDataAccessMode);
            }

            RuntimeUtility.ForceGcAndWait();

            var lockAcquired = false;

            try
            {
                this.LogEvent(LogEventTypeEnum.Trace, DTMCatalogResources.LogInfoSavingCatalogStarted);

                try
                {
                    UserInformation lockingUserInfo;
                    // The lock result is kept so Unlock is called when the lock was actually
                    // taken; a record locked by another user is not written.
                    lockAcquired = m_Record.Lock(this.UserInformation, out lockingUserInfo);
                    if (!lockAcquired)
                    {
                        // A lock held by another user is reported with that user's information,
                        // and nothing is written.
                        throw new DBAdapterRecordLockException(this, lockingUserInfo, DTMCatalogResources.RuntimeFrameExceptionSaveErrorWhileCreatingLockForCatalogRecord);
                    }
                }
                catch (Exception ex)
                {
                    // This catch also receives the lock exception thrown just above and passes it
                    // through GetCausalException with the same message.
                    throw RuntimeFrameException.GetCausalException(this, DTMCatalogResources.RuntimeFrameExceptionSaveErrorWhileCreatingLockForCatalogRecord, ex);
                }

                try
                {
                    // The mutex is taken after the record lock. ReleaseMutex sits in finally, so
                    // it runs even when a save step throws.
                    s_accessMutex.WaitOne();

                    // The catalog data is written first, then the icons, then the bitmaps. A
                    // failure in one step stops the later steps.
                    SaveToStreamOrDbRecord();

                    SaveIcons();

                    SaveBitmaps();
                }
                finally
                {
                    s_accessMutex.ReleaseMutex();
                }

                //Update the version counter and notify other catalog instances ...
                m_RuntimeFrame.OnCatalogUpdated(m_instanceId);
            }
            finally
            {
                try
                {
                    // lockAcquired stays false when Lock threw or returned false, so another
                    // user's lock is never released here.
                    if (lockAcquired && m_Record != null)
                    {
                        m_Record.Unlock();
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Does nothing unless an update is running. Otherwise it interrupts the builder and
        /// detaches the finish handler, so the interrupted build cannot replace the dataset or
        /// raise Updated. The builder reference is kept until the next Update overwrites it.
        /// </summary>
        void IDTMCatalog.StopUpdate()
        {
            if (m_state != CatalogState.Updating)
            {
                return;
            }

            if (m_dtmCatalogBuilder != null)
            {
                m_dtmCatalogBuilder.Interrupt();
                m_dtmCatalogBuilder.BuildAllFinished -= Catalog_BuildAllFinished;
            }
            m_state = CatalogState.Idle;
        }

        /// <summary>
        /// Validates the COM environment first, then refuses a second concurrent update. It creates
        /// a new builder for each update and hands it the runtime catalog list. Completion arrives
        /// through Catalog_BuildAllFinished.
        /// </summary>
        void IDTMCatalog.Update()
        {
            ComEnvironmentValidator.ValidateAllComEnvironment();

            if (m_state == CatalogState.Updating)
            {
                throw new InvalidOperationException(DTMCatalogResources.InvalidOperationExceptionInvalidFunctionCallInCurrentState);
            }

            m_dtmCatalogBuilder = new DtmCatalogBuilder(this, m_Events);
            // The handler is attached before the build starts, so a build that finishes inside
            // BuildCatalog is still handled.
            m_dtmCatalogBuilder.BuildAllFinished += Catalog_BuildAllFinished;
            // State is set before BuildCatalog runs. If the build finishes synchronously, the
            // handler can reset it to Idle; setting it afterwards would leave it stuck on
            // Updating.
            m_state = CatalogState.Updating;
            m_dtmCatalogBuilder.BuildCatalog(m_DtmCatalogList);
        }

        /// <summary>
        /// IDtmCatalogFdt2 extensions forwarding
        /// </summary>
        IDeviceTypeInfoEntry IDtmCatalogFdt2.DeviceTypeQuery(Fdt.Dtm.DeviceIdentInfo deviceInfo)
        {
            // Forwards to the FDT2-specific catalog.
            return m_DtmCatalogFdt2.DeviceTypeQuery(deviceInfo);
        }

        Fdt.Dtm.DeviceIdentInfo[] IDtmCatalogFdt2.DeviceIdentInfoByProtocolQuery(Guid protocolId, BusProtocol protocol)
        {
            return m_DtmCatalogFdt2.DeviceIdentInfoByProtocolQuery(protocolId, protocol);
        }

        MatchingDeviceResult[] IDtmCatalogFdt2.DeviceTypesMatchingDeviceScanInfoQuery(Fdt.Dtm.DeviceScanInfo scanInfo)
        {
            return m_DtmCatalogFdt2.DeviceTypesMatchingDeviceScanInfoQuery(scanInfo);
        }

        /// <summary>
        /// Empty, so calling Load through IDtmCatalogFdt2 on this object has no effect.
        /// </summary>
        void IDtmCatalogFdt2.Load()
        {
            // nothing do to here at the moment
        }

        /// <summary>
        /// IDtmCatalogFdt3 extensions forwarding
        /// </summary>
        IDeviceTypeInfoEntry IDtmCatalogFdt3.DeviceTypeQuery(Fdt.Dtm.DeviceIdentInfo deviceInfo)
        {
            // Forwards to the FDT3-specific catalog.
            return m_DtmCatalogFdt3.DeviceTypeQuery(deviceInfo);
        }

        Fdt.Dtm.DeviceIdentInfo[] IDtmCatalogFdt3.DeviceIdentInfoByProtocolQuery(Guid protocolId, BusProtocol protocol)
        {
            return m_DtmCatalogFdt3.DeviceIdentInfoByProtocolQuery(protocolId, protocol);
        }

        MatchingDeviceResult[] IDtmCatalogFdt3.DeviceTypesMatchingDeviceScanInfoQuery(Fdt.Dtm.DeviceScanInfo scanInfo)
        {
            return m_DtmCatalogFdt3.DeviceTypesMatchingDeviceScanInfoQuery(scanInfo);
        }

        /// <summary>
        /// Empty, so calling Load through IDtmCatalogFdt3 on this object has no effect.
        /// </summary>
        void IDtmCatalogFdt3.Load()
        {
            // nothing do to here at the moment
        }

        /// <summary>
        /// Marks the catalog Disposed and raises Disposed. Finalization is suppressed only when
        /// disposing is true, which both public Dispose paths pass.
        /// </summary>
        private void Dispose(bool disposing)
        {
            m_state = CatalogState.Disposed;
            m_Events.OnDisposed(this);
            if (disposing)
            {
                GC.SuppressFinalize(this);
            }
        }

        /// <summary>
        /// Each call creates a new manager bound to this catalog.
        /// </summary>
        private IMatchingManager GetMatchingManager()
        {
            return new MatchingManager(this);
        }

        /// <summary>
        /// Raises Changed only for updates saved by another instance. For example, with instances A
        /// and B, a call carrying A's id makes B raise Changed while A stays silent.
        /// </summary>
        internal void OnCatalogUpdated(string sourceInstance)
        {
            if ((InstanceId != sourceInstance))
            {
                m_Events.OnChanged(this);
            }
        }

        /// <summary>
        /// gets all Identification values that belongs to the same protocol.
        /// Note: handle hart basic and fsk as a single entity
        /// </summary>
        private List<IDeviceIdentificationEntry> GetAllIdentFromProtocol(IGeneralDeviceIdentificationInfo deviceIdentification)
        {
            // new Guid throws when the protocol id text is null or not in a Guid format.
            var onlineProtocol = new Guid(deviceIdentification.ProtocolID.Value);

            IDeviceIdentificationEntry[] deviceIdentificationEntries;

            // With interoperability enabled, HART basic and FSK identifications are collected
            // together, as if they were one protocol.
            if (BaseAspects.HartBasicAndFskInteroperabilityEnabled && onlineProtocol.IsHartBasicOrFsk())
            {
                deviceIdentificationEntries = GetAllHartFskIdentEntries(onlineProtocol);
            }
            else
            {
                // The protocol filter is built by joining the two filter fragments around the
                // protocol Guid.
                var filterExpression = string.Concat(IdentAttribute.ProtocolIDentPropertyFilter, onlineProtocol, IdentAttribute.ProtocolIDentPropertyFilter2);
                deviceIdentificationEntries = DeviceIdentificationQuery(filterExpression, string.Empty);
            }

            var identifications = new List<IDeviceIdentificationEntry>(deviceIdentificationEntries);

            // The "B" format writes the Guid in braces. The log reports it together with the
            // number of entries found.
            string logTxt = string.Format(CultureInfo.InvariantCulture, DTMCatalogResources.LogInternDeviceIdentificationQueryForProtocolIdReturned,
                                          onlineProtocol.ToString("B"), identifications.Count);

            this.LogEvent(LogEventTypeEnum.CatalogSearchResult, logTxt);

            return identifications;
        }

        /// <summary>
        /// Selects the HART basic and FSK identifications together and puts entries of the online
        /// protocol first. Entries of the other protocol are appended only if their device type is
        /// not already among the online-protocol entries. Example with HART basic online: [FSK T1,
        /// Basic T1, FSK T2] becomes [Basic T1, FSK T2].
        /// </summary>
        private IDeviceIdentificationEntry[] GetAllHartFskIdentEntries(Guid onlineProtocol)
        {
            var combinedFilterExpression = string.Format(IdentAttribute.ProtocolIDentPropertyFilterForHartBasicAndFsk, HartOperations.HartBasic, HartOperations.HartFsk);

            var deviceIdentificationEntries = DeviceIdentificationQuery(combinedFilterExpression, string.Empty);

            //in order to have 'CATALOG_SEARCH_SUCCESSFUL' for the current identification, we need to move all entries with a protocol id equal to the online protocol to the front of the collection:
            var prioList = new List<IDeviceIdentificationEntry>();
            var otherList = new List<IDeviceIdentificationEntry>();

            foreach (IDeviceIdentificationEntry entry in deviceIdentificationEntries)
            {
                // Entries without a protocol id cannot be parsed as a Guid, so they are dropped.
                if (string.IsNullOrWhiteSpace(entry.ProtocolID?.Value))
                {
                    continue;
                }

                var protocolId = new Guid(entry.ProtocolID.Value);
                if (protocolId == onlineProtocol)
                {
                    prioList.Add(entry);
                }
                else
                {
                    otherList.Add(entry);
                }
            }

            // A copy keeps prioList unchanged, so Exists checks only online-protocol entries. Two
            // other-protocol entries with the same device type are therefore both kept.
            var allItemsList = prioList.ToList();
            allItemsList.AddRange(otherList.Where(agf => !prioList.Exists(ae => ae.DeviceTypes.Id == agf.DeviceTypes.Id)));
            return allItemsList.ToArray();
        }


        /// <summary>
        /// Runs when the builder finishes. A build that produced a dataset replaces the old one,
        /// which is disposed first. The state goes back to Idle before the Ready progress and
        /// Updated events are raised, so handlers see an idle catalog. Finally the builder is
        /// detached, disposed and dropped.
        /// </summary>
        private void Catalog_BuildAllFinished(object sender, BuildFinishedEventArgs e)
        {
            // A failed build brings no dataset; the old one is kept then.
            if (e.DtmCatalogDataset != null)
            {
                //Dispose old dataset if available.
                m_OemFdtDataSet?.Dispose();

                //Store new revision of the dataset.
                m_OemFdtDataSet = e.DtmCatalogDataset;
            }

            //Mark new FDT_Catalog object as ready for use.
            m_state = CatalogState.Idle;

            //Indicate that we finished the update cycle.
            m_Events.OnProgress(this, new ProgressEventArgs(ProgressEventArgs.ProgressType.Ready, 100, string.Empty, false));

            //Trigger event so the client can react on the finishing of the update process
            m_Events.OnUpdated(this, e.Message);

            // Detaching before Dispose removes this catalog's handler from the builder, and
            // clearing the field means the next Update starts with a fresh builder.
            if (m_dtmCatalogBuilder != null)
            {
                m_dtmCatalogBuilder.BuildAllFinished -= Catalog_BuildAllFinished;
                m_dtmCatalogBuilder.Dispose();
                m_dtmCatalogBuilder = null;
            }
        }

        /// <summary>
        /// Stream-capable records get the dataset written as XML to a stream; other records get an
        /// XML string. This matches the choice LoadCatalog makes when reading.
        /// </summary>
        private void SaveToStreamOrDbRecord()
        {
            var record = m_Record as IDtmCatalogRecordStream;
            if (record != null)
            {
                SaveToStream(record);
            }
            else
            {
                SaveToDbRecord();
            }
        }

        /// <summary>
        /// The record's bitmaps are cleared before the dataset's bitmaps are saved, so bitmaps no
        /// longer in the dataset are removed. Records without IDtmCatalogRecord3 skip this step
        /// without an error.
        /// </summary>
        private void SaveBitmaps()
        {
            try
            {
                if (m_Record is IDtmCatalogRecord3 record)
                {
                    record.ClearAllBitmaps();
                    var bitmaps = m_OemFdtDataSet.GetBitmaps();
                    record.SaveBitmaps(bitmaps);
                }
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DTMCatalogResources.RuntimeFrameExceptionErrorWhileSavingBitmapsToCatalogRecord, ex);
            }
        }

        /// <summary>
        /// The icons are always cleared, but saved only when the dataset has some. An empty or null
        /// icon collection therefore leaves the record with no icons.
        /// </summary>
        private void SaveIcons()
        {
            try
            {
                m_Record.ClearAllIcons();
                var icons = m_OemFdtDataSet.GetStoredIcons();

                if (icons != null && icons.Count > 0)
                {
                    m_Record.SaveIcons(icons);
                }
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DTMCatalogResources.RuntimeFrameExceptionErrorWhileSavingIconsToCatalogRecord, ex);
            }
        }

        /// <summary>
        /// Serialization and the record write are wrapped separately, so the exception message
        /// shows which of the two failed.
        /// </summary>
        private void SaveToDbRecord()
        {
            string xmlString;
            try
            {
                xmlString = m_OemFdtDataSet.GetXml();
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DTMCatalogResources.RuntimeFrameExceptionErrorWhileWritingCatalogDataSetToXml, ex);
            }

            try
            {
                m_Record.Save(xmlString);
                this.LogEvent(LogEventTypeEnum.Trace, DTMCatalogResources.LogInfoSavingCatalogSuccessfullyFinished);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DTMCatalogResources.RuntimeFrameExceptionErrorWhileSavingCatalogRecord, ex);
            }
        }

        private void SaveToStream(IDtmCatalogRecordStream record)
        {
            try
            {
                // The write stream is disposed before success is logged, so the success message
                // follows a completed write.
                using (var recordStream = record.OpenWriteStream())
                {
                    m_OemFdtDataSet.WriteXml(recordStream);
                }

                this.LogEvent(LogEventTypeEnum.Trace, DTMCatalogResources.LogInfoSavingCatalogSuccessfullyFinished);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DTMCatalogResources.RuntimeFrameExceptionErrorWhileSavingCatalogRecord, ex);
            }
        }

        /// <summary>
        /// Returns false when the record holds no catalog data. Load then keeps the freshly
        /// initialized dataset.
        /// </summary>
        private bool LoadCatalog()
        {
            var record = m_Record as IDtmCatalogRecordStream;
            if (record != null)
            {
                return LoadFromStream(record);
            }

            // The only way to access the catalog is to read the data from XML.
            return LoadFromDbRecord();
        }

        private bool LoadFromDbRecord()
        {
            // First retrieve the data from the catalog-record.
            string frameCatalog = m_Record.Load();

            // A null or empty record means no catalog has been stored yet. The dataset is left
            // unread.
            if (string.IsNullOrEmpty(frameCatalog))
            {
                return false;
            }

            using (var stringReader = new StringReader(frameCatalog))
            {
                // IgnoreSchema skips any inline schema and reads into the dataset's existing
                // tables. Data that does not fit that schema is discarded.
                m_OemFdtDataSet.ReadXml(stringReader, XmlReadMode.IgnoreSchema);
            }

            return true;
        }

        private bool LoadFromStream(IDtmCatalogRecordStream record)
        {
            // A null stream means the record has nothing stored, which is handled like an empty
            // XML record.
            Stream recordStream = record.OpenReadStream();
            if (recordStream == null)
            {
                return false;
            }

            // First retrieve the data from the record.
            using (recordStream)
            {
                // The using block disposes the stream after reading, whether or not ReadXml
                // throws.
                m_OemFdtDataSet.ReadXml(recordStream, XmlReadMode.IgnoreSchema);
            }

            return true;
        }
    }
}
