/*
 * Fills the FDT 2 part of a DTM catalog dataset from the DTM manifest files listed by the FDT
 * registry reader. BuildCatalog walks the manifests one at a time: it reports progress, raises
 * FoundDtm and FoundDtmLoaded so subscribers can drop a DTM, and stores the DTM row through
 * StoreDtmEntry. AddDeviceTypes and the Store helpers then write each device type with its vendor,
 * category, protocols, formats, classifications, identifications, icons and bitmaps. Dataset
 * changes are accepted after each manifest that succeeds and rejected when one throws. Two
 * dictionaries catch DTM and device type ids repeated across the run. At the end the FDT 2
 * modification flag row is updated, and the device ident update is confirmed or, after Cancel,
 * discarded.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using Fdt;
using Fdt.Datatypes;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Persistence.Utilities;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    partial class CatalogBuilderFdt2 : BaseAspectsFdt2, IDisposable, ICatalogBuilder
    {
        /// <summary>
        /// Manifest file names, read from the registry reader on first use and reused afterwards,
        /// so InstalledDtmCount and BuildCatalog see the same list.
        /// </summary>
        private string[] m_dtmManifestFiles;
        private readonly IFdtRegistryReaderFdt2 m_fdtRegistryReader;
        private readonly StandardSerializer m_serializer;
        /// <summary>
        /// DTM ids already stored during the current BuildCatalog run; a later manifest with the
        /// same id is reported and skipped.
        /// </summary>
        private readonly Dictionary<Guid, DtmInfo> m_foundDtms;
        /// <summary>
        /// Device type ids already stored during the current run, shared across all manifests, so a
        /// type id repeated in another DTM is also skipped.
        /// </summary>
        private readonly Dictionary<Guid, TypeInfo> m_foundDeviceTypes;
        /// <summary>
        /// Target dataset, assigned at the start of BuildCatalog; every Store helper writes into
        /// it.
        /// </summary>
        private DTMCatalogDataset m_dataset;
        private IDeviceIdentInfoManagerFdt2 m_deviceIdentMgr;
        private IDtmCatalogData m_dtmCatalogData;
        private IKnownTypesAnalyzer m_typeAnalyzer;
        /// <summary>
        /// Overall percentage for the current manifest, kept so AddDeviceTypes can report
        /// sub-progress at the same percentage.
        /// </summary>
        private int m_dtmBuildProgress;
        /// <summary>
        /// File name of the manifest being processed, used in progress texts and error messages,
        /// including those from the catch block.
        /// </summary>
        private string m_dtmBaseName;

        public event DTMCatalogFoundDtmLoadedEventHandler FoundDtmLoaded;

        public event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated;

        public event DTMCatalogFoundDtmEventHandler FoundDtm;

        public event EventHandler<BuildProgressEventArgs> BuildProgress;

        public event DTMErrorEventHandler DtmError;

        /// <summary>
        /// Device type rows from all accepted manifests, keyed by DeviceTypeID; rebuilt on each
        /// BuildCatalog call.
        /// </summary>
        public Dictionary<int, DTMCatalogDataset.DeviceTypeRow> AddedDeviceTypeRows { get; private set; }

        public List<FoundDtmDeviceTypeInfo> FoundDtmDeviceTypes { get; private set; }

        /// <summary>
        /// Error texts for manifests that could not be read; one entry per failed manifest file.
        /// </summary>
        public List<string> Errors { get; private set; }

        /// <summary>
        /// Counts the cached manifest file list, so the first access triggers the registry read.
        /// </summary>
        public int InstalledDtmCount => GetDtmFileNames().Length;

        public CatalogBuilderFdt2(IBaseAspects baseAspects, IDeviceIdentInfoManagerFdt2 p_deviceIdentMgr) : base(baseAspects)
        {
            // Runs before any other member is set up.
            InternalFactoryFdt2.InitializeClrExtension(baseAspects);
            m_deviceIdentMgr = p_deviceIdentMgr;
            m_fdtRegistryReader = IocContainer.Resolve<IFdtRegistryReaderFdt2>(true);
            m_serializer = new StandardSerializer();
            m_foundDtms = new Dictionary<Guid, DtmInfo>();
            m_foundDeviceTypes = new Dictionary<Guid, TypeInfo>();
            // The analyzer later supplies the known types needed to serialize device
            // identification objects.
            m_typeAnalyzer = UtilitiesFactory.CreateKnownTypesAnalyzer(false);
        }

        public bool IsCancelled { get; private set; }

        public void Dispose()
        {
        }

        /// <summary>
        /// The caller's counter is passed by ref so progress keeps counting across calls; each
        /// manifest adds one to it before the percentage is computed.
        /// </summary>
        public void BuildCatalog(ref int dtmBuildProgress, int overallDtmCount, DTMCatalogDataset dataset)
        {
            m_dataset = dataset;
            // Resolved here rather than in the constructor, so each build fetches the catalog data
            // service it uses to create device type infos.
            m_dtmCatalogData = IocContainer.Resolve<IDtmCatalogData>(true);

            this.FoundDtmDeviceTypes           = new List<FoundDtmDeviceTypeInfo>();
            this.AddedDeviceTypeRows           = new Dictionary<int, DTMCatalogDataset.DeviceTypeRow>();
            this.Errors                        = new List<string>();
            // The duplicate-id dictionaries are cleared, so duplicates are only detected within a
            // single build.
            this.m_foundDtms.Clear();
            this.m_foundDeviceTypes.Clear();

            // Loop through the DTM bundle file names in the FDT Registry Store
            foreach (string dtmBundleFile in GetDtmFileNames())
            {
                // Rows and infos for this manifest are collected locally and merged into the
                // public properties only after the manifest finished without an exception.
                var addedDeviceTypeRows           = new List<DTMCatalogDataset.DeviceTypeRow>();
                var foundDtmDeviceTypeInfo        = new List<FoundDtmDeviceTypeInfo>();
                this.m_dtmBaseName                   = Path.GetFileName(dtmBundleFile);

                // Process a single dtm entry from the registry
                // and revert any problem
                try
                {
                    // Test if there is a request to cancel
                    if (this.IsCancelled)
                    {
                        // Cancel only takes effect between manifests; the one being processed
                        // always runs to its end.
                        break;
                    }
                    dtmBuildProgress             += 1;
                    // Integer percentage of all DTMs handled so far, e.g. counter 4 becomes 5 and
                    // with 20 DTMs overall gives 5*100/20 = 25. An overallDtmCount of zero would
                    // throw DivideByZeroException, which the catch below records as a read error
                    // for this file.
                    this.m_dtmBuildProgress      =  (dtmBuildProgress*100)/overallDtmCount;
                    OnBuildProgress(m_dtmBuildProgress, m_dtmBaseName);

                    // The manifest reader is disposed at the end of each iteration, which also
                    // ends the FoundDtmCreated subscription attached to it below.
                    using (var dtmManifestReader = m_fdtRegistryReader.ReadDtmManifest(dtmBundleFile))
                    {
                        var dtmManifest = dtmManifestReader.GetDtmManifest();
                        var eventArgs = new FoundFdt2DtmEventArgs(dtmManifest);
                        OnFoundDtm(eventArgs);
                        // Subscribers can clear UseForDTMCatalogue to leave this DTM out; nothing
                        // is stored then, but the loop still reaches AcceptChanges.
                        if (eventArgs.UseForDTMCatalogue)
                        {
                            // Forwards the reader's FoundDtmCreated event to this builder's own
                            // subscribers, with this builder as sender.
                            dtmManifestReader.FoundDtmCreated += FdtRegistryReader_FoundDtmCreated;

                            var dtmInfoReader = dtmManifestReader.GetDtmInfoBuilder();

                            // Raise an event so subscribers of this event
                            // can modify diverse settings
                            var loadedArgs = new FoundFdt2DtmLoadedEventArgs(dtmManifest, dtmInfoReader);
                            // Second veto point, after the info builder exists, so subscribers can
                            // inspect or change it before GetDtmInfo is called.
                            OnFoundDtmLoaded(loadedArgs);
                            if (loadedArgs.UseForDTMCatalogue)
                            {
                                var dtmInfo = dtmInfoReader.GetDtmInfo();

                                // The first DTM seen with a given id wins; a later one is only
                                // logged and reported through DtmError.
                                if (!this.m_foundDtms.ContainsKey(dtmInfo.Id))                                
                                {
                                    this.m_foundDtms.Add(dtmInfo.Id, dtmInfo);

                                    // Add device types
                                    var supportedTypes = dtmManifestReader.GetSupportedTypes();
                                    // The DTM row is stored first because every device type row
                                    // added afterwards references it.
                                    var dtmInfoRow = StoreDtmEntry(dtmInfo, dtmManifestReader);
                                    this.AddDeviceTypes(dtmInfoReader.StaticFunctions, supportedTypes, dtmInfoRow, dtmManifestReader,
                                        addedDeviceTypeRows, foundDtmDeviceTypeInfo);
                                }
                                else
                                {
                                    var myDtm = this.m_foundDtms[dtmInfo.Id];
                                    var msg = string.Format(
                                        CultureInfo.InvariantCulture,
                                        DtmRuntimeFdt2Resources.Fdt2CatalogBuilderDuplicateDtmId,
                                        dtmInfo.Name, dtmInfo.Id, myDtm.Name);
                                    LogEvent(LogEventTypeEnum.Warning, msg);
                                    OnDtmError(this, dtmInfo.Id.ToString(), msg);
                                    // Skips the merge and AcceptChanges; no rows were added for
                                    // this duplicate.
                                    continue;
                                }
                            }
                        }
                    }
                }

                catch (Exception ex)
                {
                    // Uses the file name of the manifest that failed, since m_dtmBaseName is set
                    // before the try block.
                    var dtmName = this.m_dtmBaseName;
                    this.Errors.Add(String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2CatalogBuilderBuildCatalogExceptionDtmCanNotBeReadFromManifestFile, dtmName));
                    var innerMessage = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.Fdt2CatalogBuilderBuildCatalogExceptionAnErrorOccuredWhileAnalyzingDtmFromManifestFile, dtmName, ex.Message);
                    LogEvent(LogEventTypeEnum.Error, innerMessage, ex);

                    // Reverts every row added since the previous AcceptChanges, which are the rows
                    // of this manifest, since each successful manifest is accepted at the end of
                    // its iteration; the local row lists are dropped with it.
                    m_dataset.RejectChanges();
                    OnDtmError(this, dtmBundleFile, innerMessage);

                    // A failing manifest ends only its own iteration; the build goes on with the
                    // next file.
                    continue;
                }

                this.FoundDtmDeviceTypes.AddRange(foundDtmDeviceTypeInfo);
                foreach (DTMCatalogDataset.DeviceTypeRow deviceTypeRow in addedDeviceTypeRows)
                {
                    // Keyed by DeviceTypeID; the rows of one manifest are added only after the
                    // whole manifest was processed.
                    this.AddedDeviceTypeRows.Add(deviceTypeRow.DeviceTypeID, deviceTypeRow);
                }

                // Accept all changes in dataset and continue with the next DTM entry
                // because all changes must be made in one transaction we can accept any
                // changes yet made
                m_dataset.AcceptChanges();
            }

            // The duplicate-id dictionaries are emptied so they hold no type data after the build.
            this.m_foundDtms.Clear();
            this.m_foundDeviceTypes.Clear();

            // One modification flag row per FDT major version; the row for version 2 is created on
            // the first build.
            var dtmModificationFlag = dataset.DTMModificationFlag.FirstOrDefault(row => row.FdtMajorVersion == 2);
            if (dtmModificationFlag == null)
            {
                dtmModificationFlag = this.m_dataset.DTMModificationFlag.NewDTMModificationFlagRow();
                dtmModificationFlag.FdtMajorVersion = 2;
                this.m_dataset.DTMModificationFlag.AddDTMModificationFlagRow(dtmModificationFlag);
            }
            // The registry store's modification time is stored in the "u" universal sortable
            // pattern, so it can be compared with a later read.
            dtmModificationFlag.LastUpdateTag = m_fdtRegistryReader.ReadDtmModificationDateTime().ToString("u");

            // A cancelled build resets the flag so the instance could be used again, rejects
            // pending dataset changes and discards the device ident manager's update instead of
            // confirming it.
            if (this.IsCancelled)
            {
                this.IsCancelled = false;
                m_dataset.RejectChanges();
                this.m_deviceIdentMgr.DiscardUpdate();
                // The manager is released on both paths, so this instance holds no device ident
                // manager after a build.
                this.m_deviceIdentMgr = null;
                return;
            }

            m_dataset.AcceptChanges();
            this.m_deviceIdentMgr.ConfirmUpdate();
            this.m_deviceIdentMgr = null;
        }

        /// <summary>
        /// Only sets a flag; BuildCatalog checks it before each manifest and once after the loop.
        /// </summary>
        public void Cancel()
        {
            this.IsCancelled = true;
        }

        private string[] GetDtmFileNames()
        {
            if (m_dtmManifestFiles == null)
            {
                // A null result from the reader is replaced by an empty array, so callers can
                // always enumerate and count the list.
                m_dtmManifestFiles = m_fdtRegistryReader.GetDtmManifestFileNames();
                if (m_dtmManifestFiles == null)
                {
                    m_dtmManifestFiles = new String[] { };
                }
            }
            return m_dtmManifestFiles;
        }

        /// <summary>
        /// Returns the id of the first icon whose semantic info matches the requested one, or an
        /// empty string when the type has no icons or none matches.
        /// </summary>
        private static string GetConceptualImageId(TypeInfo p_typeInfo, SemanticInfo p_conceptualImage)
        {
            var iconId = string.Empty;
            var icons = p_typeInfo.Icons;
            if (icons == null)
            {
                return iconId;
            }

            var imageInfo = icons.FirstOrDefault(i => Fdt2Semantics.Matching(i.SemanticInfo, p_conceptualImage));
            return imageInfo == null ? string.Empty : imageInfo.Id;
        }

        private void OnFoundDtm(FoundFdt2DtmEventArgs p_args)
        {
            // Each raiser copies the event to a local before the null check, so an unsubscribe
            // between the check and the call can't leave a null delegate to invoke.
            DTMCatalogFoundDtmEventHandler handler = this.FoundDtm;
            if (handler != null)
            {
                handler(this, p_args);
            }
        }

        private void FdtRegistryReader_FoundDtmCreated(object sender, FoundDtmCreatedEventArgs e)
        {
            DTMCatalogFoundDtmCreatedEventHandler handler = this.FoundDtmCreated;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        private void OnFoundDtmLoaded(FoundFdt2DtmLoadedEventArgs args)
        {
            var handler = FoundDtmLoaded;
            if (handler != null)
            {
                handler(this, args);
            }
        }

        private void OnBuildProgress(int progressPercentage, string dtmFileName)
        {
            var handler = BuildProgress;
            if (handler != null)
            {
                handler(this, new BuildProgressEventArgs(progressPercentage, dtmFileName));
            }
        }

        private void OnDtmError(object sender, string fileName, string message)
        {
            var handler = DtmError;
            if (handler != null)
            {
                handler(sender, fileName, message);
            }
        }

        /// <summary>
        /// Writes one device type row and its dependent rows for each supported type of a DTM. New
        /// rows and infos go into the caller's lists, so BuildCatalog can keep or drop them with
        /// the manifest. Any exception except those from icons and bitmaps propagates and causes
        /// the whole manifest to be rejected.
        /// </summary>
        void AddDeviceTypes(IStaticFunctionInformation staticFunctions, IEnumerable<TypeInfo> supportedTypes, DTMCatalogDataset.DTMInfoRow dtmInfoRow,
            IDtmManifestReaderFdt2 dtmManifestReader,
            List<DTMCatalogDataset.DeviceTypeRow> addedDeviceTypeRows,
            List<FoundDtmDeviceTypeInfo> foundDtmDeviceTypeInfo)
        {
            if (supportedTypes == null)
            {
                return;
            }

            int currentDtmDeviceTypeIndex = 1;
            // Materialized once so the count and the loop enumerate the same items.
            var cachedSupportedTypes = supportedTypes.ToList();
            int numberOfDeviceTypes = cachedSupportedTypes.Count;
            // Sub-progress is only reported when a DTM has more than one device type.
            bool showSubProgressState = numberOfDeviceTypes > 1;

            foreach (var type in cachedSupportedTypes)
            {
                // A type id already stored by this or an earlier manifest in this run is reported
                // and skipped; the rest of the DTM is still stored.
                if (this.m_foundDeviceTypes.ContainsKey(type.Id))
                {
                    var myDeviceType = this.m_foundDeviceTypes[type.Id];
                    var msg = String.Format(
                        CultureInfo.InvariantCulture,
                        DtmRuntimeFdt2Resources.Fdt2CatalogBuilderDuplicateDeviceTypeId,
                        type.ProductName, type.Id, myDeviceType.ProductName);
                    LogEvent(LogEventTypeEnum.Warning, msg);
                    OnDtmError(this, type.Id.ToString(), msg);
                    continue;
                }

                this.m_foundDeviceTypes.Add(type.Id, type);
                var deviceVendorRow = StoreDeviceVendorRow(type.ProductManufacturerName);
                // Throws NotSupportedException for a type with neither client nor host bus
                // categories, which rejects the whole manifest.
                var dtmCategory = GetDtmCategory(type.BusCategories);
                var dtmTypeRow = StoreDTMTypeRow(dtmCategory.ToString());
                // The serialized DTM information is coming to the container memory store but within the DTM-Catalog
                // the information shall also be persisted for future use.
                var deviceTypeserializedData = Convert.ToBase64String(m_serializer.Serialize(type));
                var conceptualImageID = GetConceptualImageId(type, Fdt2Semantics.ConceptualImage);
                // Stored before the device type row because that row references the used dataset
                // format, which may be null.
                var dataSetFormatRow = StoreDatasetFormatRow(type);
                string staticFunctionsData = null;
                if (staticFunctions != null)
                {
                    // Static function data is optional; it stays null when there is no static
                    // function information or none for this type.
                    StaticFunctionInfo sfw = staticFunctions.GetStaticFunctions(type);
                    if (sfw != null)
                    {
                        staticFunctionsData = Convert.ToBase64String(m_serializer.Serialize(sfw));
                    }
                }

                var deviceTypeRow = this.m_dataset.DeviceType.AddDeviceTypeRow(type.ProductName,
                    type.ProductRevision, type.Date ?? String.Empty,
                    deviceVendorRow, dtmTypeRow, type.Id, String.Empty, deviceTypeserializedData,
                    conceptualImageID, dataSetFormatRow, dtmInfoRow, staticFunctionsData,
                    string.Empty);
                addedDeviceTypeRows.Add(deviceTypeRow);
                var deviceTypeInfos = m_dtmCatalogData.CreateDeviceTypeInfos(new[] { deviceTypeRow });
                // CreateDeviceTypeInfos gets a one-element array, so the first result belongs to
                // this row.
                var foundDeviceTypeInfo = new FoundDtmDeviceTypeInfo(deviceTypeRow.DeviceTypeID, deviceTypeInfos[0]);
                foundDtmDeviceTypeInfo.Add(foundDeviceTypeInfo);

                // The dependent rows need the device type row, so they are written only after it
                // exists.
                StoreSupportedAndRequiredProtocols(type, deviceTypeRow);
                StoreProtocolData(type, deviceTypeRow, dataSetFormatRow);
                this.StoreDeviceClassInformation(type, deviceTypeRow);
                this.StoreDeviceIdentification(type, deviceTypeRow, dtmManifestReader);
                this.StoreDeviceTypeIcons(type, dtmManifestReader);
                this.StoreBitmaps(type, dtmManifestReader);

                if (showSubProgressState)
                {
                    // The index counts up from 1 per stored type, e.g. with 3 types the texts read
                    // 1 of 3, 2 of 3, 3 of 3, all at the same overall percentage; skipped
                    // duplicates are not counted.
                    var subProgressState = ResourceFdt.CatalogBuilderLoadingSubProgressState(this.m_dtmBaseName, currentDtmDeviceTypeIndex++, numberOfDeviceTypes);
                    OnBuildProgress(m_dtmBuildProgress, subProgressState);
                }
            }
        }

        /// <summary>
        /// An icon that can't be read or stored is logged as a warning and swallowed, so the device
        /// type stays in the catalog; icons stored before the failure remain.
        /// </summary>
        private void StoreDeviceTypeIcons(TypeInfo p_type, IDtmManifestReaderFdt2 p_dtmManifestReader)
        {
            try
            {
                if (p_type.Icons != null)
                {
                    foreach (FdtIconInfo icon in p_type.Icons)
                    {
                        Icon iconRef = p_dtmManifestReader.GetFdtIcon(icon.Id);
                        var m_icon = new DTMCatalogIcon(p_type.Id, icon.Id, iconRef);
                        m_dataset.StoreIcon(m_icon);
                    }
                }
            }
            catch (Exception ex)
            {
                string msg = string.Format(DtmRuntimeFdt2Resources.Fdt2CatalogBuilderErrorStoreDeviceIcons, p_type.ProductName);
                LogEvent(LogEventTypeEnum.Warning, msg, ex);
            }
        }

        /// <summary>
        /// Same handling as icons: a failing bitmap is logged and the rest of that type's bitmaps
        /// are skipped, without rejecting the device type.
        /// </summary>
        private void StoreBitmaps(TypeInfo p_type, IDtmManifestReaderFdt2 p_dtmManifestReader)
        {
            try
            {
                var bitmaps = p_type.Bitmaps;
                if (bitmaps != null)
                {
                    foreach (FdtBitmapInfo fdtBitmap in bitmaps)
                    {
                        var reference = p_dtmManifestReader.GetFdtBitmap(fdtBitmap.Id);
                        var identifier = new FdtImageId(p_type.Id, fdtBitmap.Id);
                        this.m_dataset.AddBitmap(identifier, reference);
                    }
                }
            }
            catch (Exception ex)
            {
                string msg = String.Format(DtmRuntimeFdt2Resources.Fdt2CatalogBuilderErrorStoreDeviceBitmaps, p_type.ProductName);
                LogEvent(LogEventTypeEnum.Warning, msg, ex);
            }
        }

        /// <summary>
        /// Derives the category from the bus categories: Client sets supportsProtocol, Host sets
        /// requiresProtocol. Both give Gateway, Client only gives Communication, Host only gives
        /// Device. Other category types are ignored, so a list without Client or Host entries ends
        /// in the exception.
        /// </summary>
        private DtmCategory GetDtmCategory(FdtList<BusCategory> product_busCategories)
        {
            bool supportsProtocol = false;
            bool requiresProtocol = false;
            foreach (BusCategory category in (List<BusCategory>)product_busCategories)
            {
                if (category.CommunicationType == BusCategory.CategoryType.Client)
                {
                    supportsProtocol = true;
                }
                else if (category.CommunicationType == BusCategory.CategoryType.Host)
                {
                    requiresProtocol = true;
                }
            }

            if (supportsProtocol && requiresProtocol)
            {
                return DtmCategory.Gateway;
            }
            if (supportsProtocol)
            {
                return DtmCategory.Communication;
            }
            if (requiresProtocol)
            {
                return DtmCategory.Device;
            }
            throw new NotSupportedException(String.Format("DeviceType without BusCategories must not exist."));
        }

        /// <summary>
        /// Only host bus categories carry identification data. For each one the ident infos are
        /// registered with the device ident manager under the type id and that category's bus
        /// protocol, then each info is serialized with its known types and stored as a row.
        /// </summary>
        private void StoreDeviceIdentification(TypeInfo p_type, DTMCatalogDataset.DeviceTypeRow p_deviceTypeRow,
            IDtmManifestReaderFdt2 p_dtmManifestReader)
        {
            if (p_type == null || p_type.BusCategories == null)
            {
                return;
            }
            IEnumerable<BusCategory> deviceCategories = from bc in p_type.BusCategories
                                                        where bc.CommunicationType == BusCategory.CategoryType.Host
                                                        select bc;
            foreach (var deviceCategory in deviceCategories)
            {
                var deviceIdentInfos = p_dtmManifestReader.GetDeviceIdentInfo(p_type.Id, deviceCategory);
                if (deviceIdentInfos == null)
                {
                    // A null result ends the whole method, so later host categories of this type
                    // get no identification rows.
                    return;
                }
                this.m_deviceIdentMgr.AddDeviceIdents(deviceIdentInfos, p_type.Id, Fdt2DatatypeHelper.ToBusProtocol(deviceCategory));
                foreach (var deviceIdentInfo in deviceIdentInfos)
                {
                    // Determine if there are any known type to serialize:
                    var types = m_typeAnalyzer.GetKnownTypes(deviceIdentInfo);
                    var serialized = Convert.ToBase64String(m_serializer.Serialize(deviceIdentInfo, types));

                    this.m_dataset.DeviceIdentification.AddDeviceIdentificationRow(serialized,
                        null, p_deviceTypeRow, deviceCategory.ProtocolId, string.Empty);
                }
            }
        }

        private void StoreDeviceClassInformation(TypeInfo p_type, DTMCatalogDataset.DeviceTypeRow p_deviceTypeRow)
        {
            // Device types use DeviceClassifications; only when that is absent are module types
            // tried through ModuleClassifications. Both are written into the same classification
            // table as id and domain id strings.
            var deviceTypeInfo = p_type as DeviceTypeInfo;
            if (deviceTypeInfo != null && deviceTypeInfo.DeviceClassifications != null)
            {
                foreach (DeviceClassification curDevClassification in deviceTypeInfo.DeviceClassifications)
                {
                    m_dataset.DeviceClassification.AddDeviceClassificationRow(
                        curDevClassification.Id.ToString(),
                        curDevClassification.DomainId.ToString(),
                        p_deviceTypeRow);
                }
            }
            else
            {
                var moduleTypeInfo = p_type as ModuleTypeInfo;
                if (moduleTypeInfo != null && moduleTypeInfo.ModuleClassifications != null)
                {
                    foreach (DeviceClassification curModuleClassification in moduleTypeInfo.ModuleClassifications)
                    {
                        m_dataset.DeviceClassification.AddDeviceClassificationRow(
                            curModuleClassification.Id.ToString(),
                            curModuleClassification.DomainId.ToString(),
                            p_deviceTypeRow);
                    }
                }
            }
        }

        /// <summary>
        /// Looks up the used dataset format by id and adds it only when missing, so device types
        /// share one row per format; returns null when the type has no format data.
        /// </summary>
        private DTMCatalogDataset.DataSetFormatRow StoreDatasetFormatRow(TypeInfo p_Type)
        {
            if (p_Type == null || p_Type.DatasetFormats == null)
            {
                return null;
            }
            var datasetFormatValue = p_Type.DatasetFormats.Used.Id;
            var dataSetFormatRow = m_dataset.DataSetFormat.FindByFormatID(datasetFormatValue);
            if (dataSetFormatRow == null)
            {
                dataSetFormatRow = m_dataset.DataSetFormat.AddDataSetFormatRow(datasetFormatValue, string.Empty);
            }
            return dataSetFormatRow;
        }

        private void StoreProtocolData(TypeInfo p_type, DTMCatalogDataset.DeviceTypeRow p_deviceTypeRow, DTMCatalogDataset.DataSetFormatRow p_dataSetFormat)
        {
            if (p_type == null || p_type.DatasetFormats == null || p_type.DatasetFormats.ReadSupported == null)
            {
                return;
            }
            // Repeated read-supported format ids are written once per device type; the set only
            // lives for this call.
            var storedFormats = new HashSet<string>();
            p_type.DatasetFormats.ReadSupported.ForEach(formatInfo =>
            {
                var curValue = formatInfo.Id.ToString();
                if (storedFormats.Add(curValue))
                {
                    m_dataset.SupportedDataSetFormats.AddSupportedDataSetFormatsRow(curValue, p_deviceTypeRow, p_dataSetFormat);
                }
            });
        }

        /// <summary>
        /// Each bus category gets a shared protocol row; Host categories link it as required
        /// protocol and Client categories as supported protocol.
        /// </summary>
        private void StoreSupportedAndRequiredProtocols(TypeInfo p_type, DTMCatalogDataset.DeviceTypeRow p_deviceTypeRow)
        {
            if (p_type == null || p_type.BusCategories == null)
            {
                return;
            }
            p_type.BusCategories.ForEach(category =>
            {
                var protocol = this.StoreProtocolRow(category.ProtocolId, category.ProtocolName);
                if (category.CommunicationType == BusCategory.CategoryType.Host)
                {
                    this.m_dataset.RequiredProtocols.AddRequiredProtocolsRow(protocol, p_deviceTypeRow);
                }
                if (category.CommunicationType == BusCategory.CategoryType.Client)
                {
                    this.m_dataset.SupportedProtocols.AddSupportedProtocolsRow(protocol, p_deviceTypeRow);
                }
            });
        }

        private DTMCatalogDataset.ProtocolRow StoreProtocolRow(Guid p_protocolId, string p_protocolName)
        {
            // Protocol rows are found by id and reused; the name only matters when the row is
            // created.
            var row = this.m_dataset.Protocol.FindByProtocolID(p_protocolId);
            if (row != null)
            {
                return row;
            }

            row = this.m_dataset.Protocol.AddProtocolRow(p_protocolId, p_protocolName);
            return row;
        }

        private DTMCatalogDataset.DTMInfoRow StoreDtmEntry(DtmInfo dtmInfo, IDtmManifestReaderFdt2 dtmManifestReader)
        {
            // The manifest is read again from the reader to get init data, root path, dynamic
            // reference and UI manifest references.
            var dtmManifestCarrier     = dtmManifestReader.GetDtmManifest();

            var name                   = dtmInfo.Name;
            string version             = dtmInfo.Version.ToString();
            string content             = String.Empty;
            var dtmId                  = dtmInfo.Id;
            var dtmInitData            = dtmManifestCarrier.DtmInitData;
            var dtmRootPath            = dtmManifestCarrier.DtmRootPath;
            string fdtConfigurationData = String.Empty;
            var major                  = dtmInfo.FdtVersion.Major;
            var minor                  = dtmInfo.FdtVersion.Minor;
            // A missing build or revision (-1) becomes 0, e.g. FDT version 2.1 with both unset
            // becomes 2.1.0.0. The normalized value is written back into dtmInfo, so the
            // serialized info and the version row agree.
            var build                  = dtmInfo.FdtVersion.Build == -1 ? 0 : dtmInfo.FdtVersion.Build;
            var revision               = dtmInfo.FdtVersion.Revision == -1 ? 0 : dtmInfo.FdtVersion.Revision;
            dtmInfo.FdtVersion         = new Version(major, minor, build, revision);

            // A DTM whose FDT version is not 2.x throws here, before any row is added for it.
            CheckFdtVersion(name, new FDTVersion(dtmInfo.FdtVersion));

            var serializedDtmInfo = Convert.ToBase64String(m_serializer.Serialize(dtmInfo));
            // The info builder reference is serialized next to the DTM info so the row can be used
            // without reading the manifest again.
            var serializedDynamicReference = Convert.ToBase64String(m_serializer.Serialize(dtmManifestCarrier.DtmInfoBuilderRef));

            DTMCatalogDataset.DTMVendorRow dtmVendor = StoreDtmVendorRow(dtmInfo.Vendor);
            DTMCatalogDataset.FdtVersionRow fdtVersion = StoreFdtVersionRow(dtmInfo.FdtVersion);
            var dtmInfoRow = this.m_dataset.DTMInfo.AddDTMInfoRow(name, version, content, dtmVendor, fdtConfigurationData,
                serializedDtmInfo, serializedDynamicReference, fdtVersion, dtmId.ToString(), dtmInitData, dtmRootPath, string.Empty);

            if (dtmManifestCarrier.UiManifestRefs != null)
            {
                // Each referenced UI manifest is read from its file, serialized and stored as a
                // child row of this DTM.
                foreach (var uiManifestRef in dtmManifestCarrier.UiManifestRefs)
                {
                    var dtmUiManifest           = dtmManifestReader.ReadDtmUiManifest(uiManifestRef.FileName);
                    var serializedDtmUiManifest = Convert.ToBase64String(m_serializer.Serialize(dtmUiManifest));
                    this.m_dataset.UiManifest.AddUiManifestRow(serializedDtmUiManifest, null, dtmInfoRow);
                }
            }

            return dtmInfoRow;
        }

        /// <summary>
        /// The parameter receives the DTM name from StoreDtmEntry. The warning is logged before
        /// throwing, and the exception reaches the catch in BuildCatalog, which rejects the
        /// manifest.
        /// </summary>
        private void CheckFdtVersion(string dtmId, FDTVersion version)
        {
            if (!version.IsFdt2X)
            {
                var message = "DTM: " + dtmId + ": " + DtmRuntimeFdt2Resources.ArgumentExceptionSupportedVersionOfCatalogEntryIsWrong;
                LogEvent(LogEventTypeEnum.Warning, message);
                throw new NotSupportedException(message);
            }
        }

        /// <summary>
        /// DTM type rows are keyed by category name, e.g. "Device", and reused once created.
        /// </summary>
        private DTMCatalogDataset.DTMTypeRow StoreDTMTypeRow(String type)
        {
            DTMCatalogDataset.DTMTypeRow result = this.m_dataset.DTMType.FindByType(type);
            if (result != null)
            {
                return result;
            }
            result = this.m_dataset.DTMType.AddDTMTypeRow(type);
            return result;
        }

        private DTMCatalogDataset.DeviceVendorRow StoreDeviceVendorRow(string manufacturerName)
        {
            string vendorName = manufacturerName;
            // Vendor names match case-insensitively under the invariant culture, so names
            // differing only in case share one row.
            DTMCatalogDataset.DeviceVendorRow result = this.m_dataset.DeviceVendor.FirstOrDefault(
                row => String.Compare(row.Name, vendorName, StringComparison.InvariantCultureIgnoreCase) == 0);
            if (result != null)
            {
                return result;
            }
            result = this.m_dataset.DeviceVendor.AddDeviceVendorRow(vendorName);
            return result;
        }

        private DTMCatalogDataset.DTMVendorRow StoreDtmVendorRow(String vendor)
        {
            // Same case-insensitive reuse as device vendors, but for the DTM vendor table.
            DTMCatalogDataset.DTMVendorRow result = this.m_dataset.DTMVendor.FirstOrDefault(
                row => String.Compare(row.Name, vendor, StringComparison.InvariantCultureIgnoreCase) == 0);
            if (result != null)
            {
                return result;
            }
            result = this.m_dataset.DTMVendor.AddDTMVendorRow(vendor);
            return result;
        }

        private DTMCatalogDataset.FdtVersionRow StoreFdtVersionRow(Version version)
        {
            // Matches all four version parts; the input already has build and revision normalized
            // by StoreDtmEntry, so the lookup and the stored values agree.
            var result = from row in this.m_dataset.FdtVersion
                         where row.Major == version.Major && row.Minor == version.Minor &&
                         row.Revision == version.Revision && row.Build == version.Build
                         select row;
            var firstResult = result.FirstOrDefault();
            if (firstResult != null)
            {
                return firstResult;
            }
            return this.m_dataset.FdtVersion.AddFdtVersionRow(
                version.Major,
                version.Minor,
                version.Build == -1 ? 0 : version.Build,
                version.Revision == -1 ? 0 : version.Revision);
        }
    }
}
