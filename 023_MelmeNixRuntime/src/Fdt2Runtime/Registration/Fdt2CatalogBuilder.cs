/*
 * Builds the FDT 2 part of a DTM catalog by reading the DTM manifest files listed by the registry
 * reader and writing DTM, device type, vendor, protocol, classification, dataset format, device
 * identification, UI manifest, icon and bitmap rows into a shared DTMCatalogDataset. BuildCatalog
 * drives the work: for each manifest it raises two events that let subscribers exclude the DTM,
 * then AddDtmInfo and AddDeviceTypes fill the dataset through GetOrAdd helpers that reuse existing
 * lookup rows. Each manifest is handled as its own unit: success ends with AcceptChanges, and an
 * exception rolls its rows back with RejectChanges. Cancel sets a flag that is checked before each
 * manifest, and the device identification manager passed in is confirmed or discarded when the
 * build ends.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Deployment;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.Callbacks;
using System.Linq;
using MelmeNix.Runtime.ComponentImplementation.Catalog;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt2Runtime.Registration
{
    /// <summary>
    /// Holds per-build state (dataset, duplicate-id tables, device identification manager), so
    /// BuildCatalog calls must not overlap on one instance.
    /// </summary>
    internal class Fdt2CatalogBuilder : BaseAspects
    {
        /// <summary>
        /// Cache for the manifest file list; filled on first use by ManifestFiles and kept for the
        /// life of the builder.
        /// </summary>
        private string[] _manifestFiles;

        #region field

        /// <summary>
        /// Source of the manifest file names, the manifests themselves and the last modification
        /// time stored in the catalog.
        /// </summary>
        private readonly IFdtRegistryReader _registryReader;
        /// <summary>
        /// Dataset given to the latest BuildCatalog call; every helper writes into it, so
        /// BuildCatalog must set it before any helper runs.
        /// </summary>
        private DTMCatalogDataset _dtmCatalogDataset;
        /// <summary>
        /// Maps DTM ids already added in the current build to their info, so a second DTM with the
        /// same id is reported and skipped; cleared at the start and end of each build.
        /// </summary>
        private readonly Dictionary<Guid, DtmInfo> _dtmIdTable;
        /// <summary>
        /// Same role as the DTM table but for device type ids, shared across all manifests of one
        /// build, so a type id may appear in only one DTM.
        /// </summary>
        private readonly Dictionary<Guid, TypeInfo> _typeIdTable;
        /// <summary>
        /// Receives device identifications during a build and is set to null again once the build
        /// has confirmed or discarded them.
        /// </summary>
        private DeviceIdentInfoManager _deviceIdentInfos;
        /// <summary>
        /// Set by Cancel and read before each manifest and at the end of BuildCatalog, which also
        /// resets it when it finds it set.
        /// </summary>
        private bool _isCancel;
        /// <summary>
        /// Raised after the DTM info builder is loaded; a handler can clear UseForDTMCatalogue to
        /// keep the DTM out of the catalog.
        /// </summary>
        public event EventHandler<FoundFdt2DtmLoadedEventArgs> FoundFdt2DtmLoaded;
        /// <summary>
        /// Raised right after a manifest is read and before the DTM info builder is loaded;
        /// clearing UseForDTMCatalogue skips that manifest before any loading.
        /// </summary>
        public event EventHandler<FoundFdt2DtmEventArgs> FoundFdt2Dtm;
        public event EventHandler<BuildFinishedEventArgs> BuildFinished;
        public event EventHandler<BuildProgressEventArgs> BuildProgress;

        /// <summary>
        /// Event if an error occurred in dtm
        /// </summary>
        public event DTMErrorEventHandler DtmError;
        #endregion
        #region property

        /// <summary>
        /// Device type rows added by the last build, keyed by DeviceTypeID; null until BuildCatalog
        /// has run once.
        /// </summary>
        public Dictionary<int, DTMCatalogDataset.DeviceTypeRow> AddedDeviceTypeRows { get; private set; }
        /// <summary>
        /// Filled only from manifests that were processed without an exception, so rows later
        /// rolled back never appear here.
        /// </summary>
        public List<FoundDtmDeviceTypeInfo> FoundDtmDeviceTypes { get; private set; }
        /// <summary>
        /// User-facing messages, one per manifest that failed with an exception; duplicate ids are
        /// logged and raised through DtmError but not listed here.
        /// </summary>
        public List<string> Errors { get; private set; }
        /// <summary>
        /// Reading this count loads the manifest file list from the registry if it was not loaded
        /// yet.
        /// </summary>
        public int Fdt2DtmCount { get { return ManifestFiles.Length; } }
        public bool IsBuildFinished { get; private set; }

        private string[] ManifestFiles
        {
            // A null list from the registry reader becomes an empty array, so callers can always
            // take Length and iterate.
            get
            {
                if (_manifestFiles == null)
                {
                    _manifestFiles = _registryReader.GetDtmManifestFileNames();
                    if (_manifestFiles == null)
                    {
                        _manifestFiles = new string[0];
                    }
                }
                return _manifestFiles;
            }
        }
        #endregion

        #region ctor

        public Fdt2CatalogBuilder(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // The registry reader comes from the IoC container, so a container registration for
            // IFdtRegistryReader must exist before construction.
            _registryReader = IocContainer.Resolve<IFdtRegistryReader>();

            _dtmIdTable = new Dictionary<Guid, DtmInfo>();
            _typeIdTable = new Dictionary<Guid, TypeInfo>();
        }

        #endregion

        #region method

        /// <summary>
        /// build catalog
        /// </summary>
        /// <param name="index">number of accomplished build</param>
        /// <param name="totalDtmCount">total number of build</param>
        public void BuildCatalog(ref int index, int totalDtmCount, DTMCatalogDataset catalogDataset, DeviceIdentInfoManager deviceIdentInfos)
        {
            // The dataset and ident manager are kept in fields because the helpers below use them
            // without taking them as parameters.
            _dtmCatalogDataset = catalogDataset;
            _deviceIdentInfos = deviceIdentInfos;
            FoundDtmDeviceTypes = new List<FoundDtmDeviceTypeInfo>();
            AddedDeviceTypeRows = new Dictionary<int, DTMCatalogDataset.DeviceTypeRow>();
            Errors = new List<string>();

            // Clearing both id tables makes duplicate detection local to this build, while the
            // dataset itself can still hold rows from earlier builds.
            _dtmIdTable.Clear();
            _typeIdTable.Clear();

            foreach (string manifest in ManifestFiles)
            {
                // Rows and infos of the current manifest go into these local lists first and are
                // merged into the public results only after the manifest finished without an
                // exception.
                List<DTMCatalogDataset.DeviceTypeRow> foundDeviceTypeRows = new List<DTMCatalogDataset.DeviceTypeRow>();
                List<FoundDtmDeviceTypeInfo> foundDtmDeviceTypeInfos = new List<FoundDtmDeviceTypeInfo>();
                try
                {
                    // The cancel check sits inside the loop, so a cancel takes effect before the
                    // next manifest, never in the middle of one.
                    if (_isCancel)
                    {
                        break;
                    }
                    // The index is passed by reference so the caller's counter keeps running
                    // across several builders; progress uses integer division, e.g. index 3 of 8
                    // total gives 3 * 100 / 8 = 37 percent.
                    index = index + 1;
                    RaiseBuildProgressEvent(index * 100 / totalDtmCount, Path.GetFileName(manifest));

                    using (IDtmManifestReader dtmManifestReader = _registryReader.ReadDtmManifest(manifest))
                    {
                        DtmManifest dtmManifest = dtmManifestReader.GetDtmManifest();
                        FoundFdt2DtmEventArgs foundDtmEvent = new FoundFdt2DtmEventArgs(dtmManifest);
                        RaiseFoundDtmEvent(foundDtmEvent);
                        
                        // First filter, based only on the manifest; the info builder is loaded
                        // only when no handler rejected the DTM.
                        if (foundDtmEvent.UseForDTMCatalogue)
                        {
                            IDtmInfoBuilder dtmInformation = dtmManifestReader.GetDtmInfoBuilder();
                            FoundFdt2DtmLoadedEventArgs foundDtmLoadedEvent = new FoundFdt2DtmLoadedEventArgs(dtmManifest, dtmInformation);
                            RaiseFoundDtmLoadedEvent(foundDtmLoadedEvent);

                            // Second filter, after the DTM info builder is available to handlers.
                            if (foundDtmLoadedEvent.UseForDTMCatalogue)
                            {
                                DtmInfo dtmInfo = dtmInformation.GetDtmInfo();
                                // A DTM id seen earlier in this build is logged and raised as an
                                // error, and this manifest is skipped; continue leaves the try
                                // block, so nothing from this manifest is merged or accepted.
                                if (_dtmIdTable.ContainsKey(dtmInfo.Id))
                                {
                                    DtmInfo oldDtmInfo = _dtmIdTable[dtmInfo.Id];
                                    string errorMessage =
                                        string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2CatalogBuilderDuplicateDtmId, dtmInfo.Name, dtmInfo.Id, oldDtmInfo.Name);
                                    LogEvent(LogEventTypeEnum.error, errorMessage);
                                    RaiseDtmErrorEvent(this, dtmInfo.Id.ToString(), errorMessage);
                                    continue;
                                }
                                // The id is recorded before any rows are added, so even if this
                                // manifest later fails, the same id in a later manifest is still
                                // treated as a duplicate.
                                _dtmIdTable.Add(dtmInfo.Id, dtmInfo);

                                FdtList<TypeInfo> supportedTypes = dtmManifestReader.GetSupportedTypes();
                                // AddDtmInfo runs first because every device type row needs the
                                // DTMInfo row as its parent.
                                DTMCatalogDataset.DTMInfoRow dtmInfoRow = AddDtmInfo(dtmInfo, dtmManifestReader);
                                // Add supported types
                                AddDeviceTypes(dtmInformation.StaticFunctions, supportedTypes, dtmInfoRow, dtmManifestReader, foundDeviceTypeRows, foundDtmDeviceTypeInfos);
                            }
                        }
                    }
                }
                catch (Exception exp)
                {
                    // Any exception while reading or adding this manifest lands here, including
                    // unsupported FDT versions and type infos without an initialized or
                    // downloadable bus category.
                    string dtmName = Path.GetFileName(manifest);
                    Errors.Add(string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2CatalogBuilderBuildCatalogExceptionDtmCanNotBeReadFromManifestFile, dtmName));

                    string errorMessage = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2CatalogBuilderBuildCatalogExceptionAnErrorOccuredWhileAnalyzingDtmFromManifestFile, dtmName, exp.Message);
                    LogEvent(LogEventTypeEnum.exception, errorMessage, exp);
                    // Rolls back only changes since the last AcceptChanges, that is the partial
                    // rows of this manifest, because each earlier successful manifest ended with
                    // AcceptChanges.
                    _dtmCatalogDataset.RejectChanges();
                    RaiseDtmErrorEvent(this, manifest, errorMessage);
                    continue;
                }
                // Reached only on success or when a filter event excluded the manifest, in which
                // case both local lists are empty.
                FoundDtmDeviceTypes.AddRange(foundDtmDeviceTypeInfos);
                foreach (DTMCatalogDataset.DeviceTypeRow deviceTypeRow in foundDeviceTypeRows)
                {
                    AddedDeviceTypeRows.Add(deviceTypeRow.DeviceTypeID, deviceTypeRow);
                }
                // Committing here is what limits a later RejectChanges to the next manifest.
                _dtmCatalogDataset.AcceptChanges();
            }

            _dtmIdTable.Clear();
            _typeIdTable.Clear();

            // The catalog keeps a single modification-flag row; it is created on the first build
            // and reused afterwards.
            DataRowCollection dtmModificationFlagRows = _dtmCatalogDataset.DTMModificationFlag.Rows;
            DTMCatalogDataset.DTMModificationFlagRow modificationRow;
            if (dtmModificationFlagRows.Count == 0)
            {
                modificationRow = _dtmCatalogDataset.DTMModificationFlag.NewDTMModificationFlagRow();
                _dtmCatalogDataset.DTMModificationFlag.AddDTMModificationFlagRow(modificationRow);
            }
            else
            {
                modificationRow = (DTMCatalogDataset.DTMModificationFlagRow)dtmModificationFlagRows[0];
            }
            // Stores the registry modification time so the catalog records which state of the
            // registry it was built from; this change is not accepted here.
            modificationRow.LastFileTime = _registryReader.ReadDtmModificationDateTime();
            // On cancel, the build is marked unfinished and the flag is reset so the next
            // BuildCatalog call starts normally.
            if (_isCancel)
            {
                IsBuildFinished = false;
                _isCancel = false;
                // Discard any renewal
                _dtmCatalogDataset.RejectChanges();
                // Device identifications collected during the build are dropped through the
                // manager instead of being confirmed.
                _deviceIdentInfos.DiscardUpdate();
                _deviceIdentInfos = null;
                return;
            }
            // The collected device identifications are committed only when the build ran to the
            // end without a cancel.
            _deviceIdentInfos.ConfirmUpdate();
            _deviceIdentInfos = null;
            IsBuildFinished = true;
        }

        /// <summary>
        /// Only sets a flag; the running build stops before its next manifest and BuildCatalog
        /// resets the flag.
        /// </summary>
        public void Cancel()
        {
            _isCancel = true;
        }

        /// <summary>
        /// Returns the id of the first icon whose semantic matches the requested one, or an empty
        /// string when the type has no icons or none matches.
        /// </summary>
        private static string GetDeviceIconId(TypeInfo typeInfo, SemanticInfo semantic)
        {
            if (typeInfo.Icons == null)
            {
                return string.Empty;
            }

            FdtIconInfo iconInfo = typeInfo.Icons.FirstOrDefault(i => FdtSemantics.Matching(i.SemanticInfo, semantic));
            if (iconInfo == null)
            {
                return string.Empty;
            }

            return iconInfo.Id;
        }

        /// <summary>
        /// The Raise methods copy the event delegate to a local first, so a handler removed between
        /// the null check and the call does not cause a null invocation.
        /// </summary>
        private void RaiseFoundDtmEvent(FoundFdt2DtmEventArgs args)
        {
            EventHandler<FoundFdt2DtmEventArgs> handlers = FoundFdt2Dtm;
            if (handlers != null)
            {
                handlers(this, args);
            }
        }

        private void RaiseFoundDtmLoadedEvent(FoundFdt2DtmLoadedEventArgs args)
        {
            EventHandler<FoundFdt2DtmLoadedEventArgs> handlers = FoundFdt2DtmLoaded;
            if (handlers != null)
            {
                handlers(this, args);
            }
        }

        private void RaiseBuildProgressEvent(int progress, string message)
        {
            EventHandler<BuildProgressEventArgs> handlers = BuildProgress;
            if (handlers != null)
            {
                handlers(this, new BuildProgressEventArgs(progress, message));
            }
        }

        private void RaiseDtmErrorEvent(object sender, string dtmId, string message)
        {
            DTMErrorEventHandler handlers = DtmError;
            if (handlers != null)
            {
                handlers(sender, dtmId, message);
            }
        }

        private void RaiseBuildFinishedEvent(string message)
        {
            EventHandler<BuildFinishedEventArgs> handlers = BuildFinished;
            if (handlers != null)
            {
                handlers(this, new BuildFinishedEventArgs(_dtmCatalogDataset, message));
            }
        }

        /// <summary>
        /// Adds one DeviceType row and its child rows per type info, plus the vendor, DTM type,
        /// protocol and dataset format rows they reference, and collects the new rows in the
        /// caller's per-manifest lists.
        /// </summary>
        private void AddDeviceTypes(
            IStaticFunctionInformation staticFunctionInformation,
            IEnumerable<TypeInfo> deviceTypes,
            DTMCatalogDataset.DTMInfoRow dtmInfoRow,
            IDtmManifestReader manifestReader,
            List<DTMCatalogDataset.DeviceTypeRow> foundDeviceTypeRows,
            List<FoundDtmDeviceTypeInfo> foundDtmDeviceTypeInfos)
        {
            if (deviceTypes == null) return;

            foreach (TypeInfo typeInfo in deviceTypes)
            {
                // A type id already added by any DTM in this build is logged and raised as an
                // error, and only that type is skipped; the other types of the manifest are still
                // added.
                if (_typeIdTable.ContainsKey(typeInfo.Id))
                {
                    TypeInfo oldTypeInfo = _typeIdTable[typeInfo.Id];
                    string errorMessage =
                        string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt2CatalogBuilderDuplicateDeviceTypeId, typeInfo.ProductName, typeInfo.Id, oldTypeInfo.ProductName);
                    LogEvent(LogEventTypeEnum.error, errorMessage);
                    RaiseDtmErrorEvent(this, typeInfo.Id.ToString(), errorMessage);
                    continue;
                }
                _typeIdTable.Add(typeInfo.Id, typeInfo);

                DTMCatalogDataset.DeviceVendorRow deviceVendorRow = GetOrAddDeviceVendor(typeInfo.ProductManufacturerName);
                // Throws when no bus category is initialized or downloadable; BuildCatalog catches
                // this and rolls back the whole manifest.
                Fdt.Dtm.DtmCategory dtmType = GetDtmType(typeInfo.BusCategories);
                DTMCatalogDataset.DTMTypeRow dtmTypeRow = GetOrAddDtmType(dtmType.ToString());
                // The full type info is stored serialized, next to its FDT assembly-qualified type
                // name, so it can be restored later with the correct concrete type.
                string typeString = DataContractHelper.Serialize(typeInfo);
                string type = FdtDatatypeHelper.GetFdtAssemblyQualifiedName(typeInfo.GetType());
                string iconId = GetDeviceIconId(typeInfo, FdtSemantics.ConceptualImage);
                DTMCatalogDataset.DataSetFormatRow dataSetFormatRow = GetOrAddDatasetFormats(typeInfo);
                // Stays null when the DTM has no static function information or returns none for
                // this type, and the row then stores null.
                string staticFunctionsInfoString = null;
                if (staticFunctionInformation != null)
                {
                    StaticFunctionInfo staticFunctions = staticFunctionInformation.GetStaticFunctions(typeInfo);
                    if (staticFunctions != null)
                    {
                        staticFunctionsInfoString = DataContractHelper.Serialize(staticFunctions);
                    }
                }


                DTMCatalogDataset.DeviceTypeRow deviceTypeRow =
                    _dtmCatalogDataset.DeviceType.AddDeviceTypeRow(
                        typeInfo.ProductName,
                        typeInfo.ProductRevision,
                        typeInfo.Date ?? string.Empty,
                        deviceVendorRow,
                        dtmTypeRow,
                        typeInfo.Id,
                        string.Empty,
                        typeString,
                        type,
                        iconId,
                        dataSetFormatRow,
                        dtmInfoRow,
                        staticFunctionsInfoString,
                        string.Empty);

                // The new row is recorded in the caller's lists, which BuildCatalog merges into
                // the public results only if the manifest completes.
                foundDeviceTypeRows.Add(deviceTypeRow);
                FoundDtmDeviceTypeInfo foundDtmDeviceType = new FoundDtmDeviceTypeInfo(deviceTypeRow.DeviceTypeID, new DTMCatalogData.DeviceTypeInfoEntry(new DTMCatalogData(this), deviceTypeRow));
                foundDtmDeviceTypeInfos.Add(foundDtmDeviceType);


                // Child rows are added after the DeviceType row exists because each of them
                // references it.
                AddBusCatagories(typeInfo, deviceTypeRow);
                AddSupportedDatasetFormats(typeInfo, deviceTypeRow, dataSetFormatRow);
                AddDeviceClassifications(typeInfo, deviceTypeRow);
                AddDeviceVariants(typeInfo, deviceTypeRow);
                AddDeviceIdentInfos(typeInfo, deviceTypeRow, manifestReader);

                // Icon and bitmap storage catch their own exceptions, so a bad image is only
                // logged and never rolls back the device type.
                StoreIcons(typeInfo, manifestReader);
                StoreBitmaps(typeInfo, manifestReader);
            }
        }

        private void StoreIcons(TypeInfo typeInfo, IDtmManifestReader manifestReader)
        {
            try
            {
                if (typeInfo.Icons != null)
                {
                    foreach (FdtIconInfo iconInfo in typeInfo.Icons)
                    {
                        // Each icon is stored under the pair of type id and icon id, so icons of
                        // different types with the same icon id stay separate.
                        Icon icon = manifestReader.GetFdtIcon(iconInfo.Id);
                        DTMCatalogIcon callback = new DTMCatalogIcon(typeInfo.Id, iconInfo.Id, icon);
                        _dtmCatalogDataset.StoreIcon(callback);
                    }
                }
            }
            catch (Exception exception)
            {
                // Any failure stops storing the remaining icons of this type; icons already stored
                // stay in place.
                string logMessage = string.Format(RuntimeFrameResources.Fdt2CatalogBuilderErrorStoreDeviceIcons, typeInfo.ProductName);
                LogEvent(LogEventTypeEnum.error, logMessage, exception);
            }
        }

        private void StoreBitmaps(TypeInfo typeInfo, IDtmManifestReader manifestReader)
        {
            try
            {
                FdtList<FdtBitmapInfo> bitmaps = typeInfo.Bitmaps;
                if (bitmaps != null)
                {
                    foreach (FdtBitmapInfo bitmapInfo in bitmaps)
                    {
                        Bitmap bitmap = manifestReader.GetFdtBitmap(bitmapInfo.Id);
                        FdtImageId imageId = new FdtImageId(typeInfo.Id, bitmapInfo.Id);
                        _dtmCatalogDataset.AddBitmap(imageId, bitmap);
                    }
                }
            }
            catch (Exception exception)
            {
                // As with icons, an exception ends bitmap storage for this type while keeping
                // bitmaps already added.
                string logMessage = string.Format(RuntimeFrameResources.Fdt2CatalogBuilderErrorStoreDeviceBitmaps, typeInfo.ProductName);
                LogEvent(LogEventTypeEnum.error, logMessage, exception);
            }
        }

        /// <summary>
        /// Reduces all bus categories to one category: both kinds present give
        /// InitializedAndDownloadable, e.g. one initialized and one downloadable category; a single
        /// kind gives that kind, and neither throws.
        /// </summary>
        private DtmCategory GetDtmType(FdtList<BusCategory> busCategories)
        {
            bool bInitialized = false;
            bool bDownloadable = false;

            foreach (BusCategory busCategory in (IEnumerable<BusCategory>)busCategories)
            {
                if (busCategory.CommunicationType == BusCategory.CategoryType.Initialized)
                {
                    bInitialized = true;
                }
                else if (busCategory.CommunicationType == BusCategory.CategoryType.Downloadable)
                {
                    bDownloadable = true;
                }
            }

            if (bDownloadable && bInitialized)
            {
                return DtmCategory.InitializedAndDownloadable;
            }

            if (bInitialized)
            {
                return DtmCategory.Initialized;
            }

            if (bDownloadable)
            {
                return DtmCategory.Downloadable;
            }
            throw new NotSupportedException("No such DTM type.");
        }

        private void AddDeviceIdentInfos(TypeInfo typeInfo, DTMCatalogDataset.DeviceTypeRow deviceTypeRow, IDtmManifestReader manifestReader)
        {
            // A null type or null bus category list adds no identifications, and no error is
            // raised.
            if ((typeInfo == null) || (typeInfo.BusCategories == null)) return;

            KnownTypesAnalyzer knownTypesAnalyzer = new KnownTypesAnalyzer();

            foreach (BusCategory category in typeInfo.BusCategories)
            {
                // The manifest reader supplies identifications per type and bus category; a null
                // result ends the whole method, so later categories of this type are not read.
                FdtList<DeviceIdentInfo> deviceIdentInfo = manifestReader.GetDeviceIdentInfo(typeInfo.Id, category);
                if (deviceIdentInfo == null) // (Attention: No information!)
                    return;

                // Registers the identifications with the manager, which only confirms or discards
                // them at the end of BuildCatalog.
                _deviceIdentInfos.AddDeviceIdents(deviceIdentInfo, typeInfo.Id, category);
                foreach (DeviceIdentInfo info in deviceIdentInfo)
                {
                    // The known types let the data contract serializer write the concrete
                    // identification subtypes found in this entry.
                    ReadOnlyCollection<Type> knownTypes = knownTypesAnalyzer.GetKnownTypes(info);
                    string serializedKnownDeviceIdentInfo = DataContractHelper.Serialize(info, knownTypes);
                    string serializedDeviceIdentInfoString = Fdt2DeviceIdentTypesHelper.GetDeviceIdentTypesString(info, knownTypes);

                    // Each identification gets its own row, linked to the device type and tagged
                    // with the protocol id of the category it came from.
                    _dtmCatalogDataset.DeviceIdentification.AddDeviceIdentificationRow(serializedKnownDeviceIdentInfo, serializedDeviceIdentInfoString, deviceTypeRow, category.ProtocolId, string.Empty);
                }
            }
        }

        /// <summary>
        /// Device types store DeviceClassifications and module types store ModuleClassifications;
        /// both end up in the same DeviceClassification table, with id and domain stored as
        /// strings.
        /// </summary>
        private void AddDeviceClassifications(TypeInfo typeinfo, DTMCatalogDataset.DeviceTypeRow deviceTypeRow)
        {
            DeviceTypeInfo deviceTypeInfo = typeinfo as DeviceTypeInfo;
            if ((deviceTypeInfo != null) && (deviceTypeInfo.DeviceClassifications != null))
            {
                foreach (DeviceClassification deviceClassification in deviceTypeInfo.DeviceClassifications)
                {
                    _dtmCatalogDataset.DeviceClassification.AddDeviceClassificationRow(
                        deviceClassification.Id.ToString(),
                        deviceClassification.DomainId.ToString(),
                        deviceTypeRow);
                }
            }
            else
            {
                // Also reached when the type is a DeviceTypeInfo with null classifications; then
                // the cast fails and no rows are added.
                ModuleTypeInfo moduleTypeInfo = typeinfo as ModuleTypeInfo;
                if ((moduleTypeInfo != null) && (moduleTypeInfo.ModuleClassifications != null))
                {
                    foreach (DeviceClassification moduleClassification in moduleTypeInfo.ModuleClassifications)
                    {
                        _dtmCatalogDataset.DeviceClassification.AddDeviceClassificationRow(
                            moduleClassification.Id.ToString(),
                            moduleClassification.DomainId.ToString(),
                            deviceTypeRow);
                    }
                }
            }
        }

        private void AddDeviceVariants(TypeInfo typeInfo, DTMCatalogDataset.DeviceTypeRow deviceTypeRow)
        {
        }
        
        /// <summary>
        /// Returns the row for the format the type marks as used, creating it on first sight, so
        /// device types that share a used format share one row.
        /// </summary>
        private DTMCatalogDataset.DataSetFormatRow GetOrAddDatasetFormats(TypeInfo typeinfo)
        {
            if (typeinfo != null)
            {
                if (typeinfo.DatasetFormats != null)
                {
                    Guid formatId = typeinfo.DatasetFormats.Used.Id;
                    DTMCatalogDataset.DataSetFormatRow dataSetFormatRow = _dtmCatalogDataset.DataSetFormat.FindByFormatID(formatId);
                    if (dataSetFormatRow == null)
                    {
                        dataSetFormatRow = _dtmCatalogDataset.DataSetFormat.AddDataSetFormatRow(formatId, string.Empty);
                    }
                    return dataSetFormatRow;
                }
            }
            // Without dataset formats the DeviceType row gets a null format reference.
            return null;
        }

        private void AddSupportedDatasetFormats(TypeInfo typeInfo, DTMCatalogDataset.DeviceTypeRow deviceTypeRow, DTMCatalogDataset.DataSetFormatRow dataSetFormatRow)
        {
            if (typeInfo != null)
            {
                if (typeInfo.DatasetFormats != null)
                {
                    if (typeInfo.DatasetFormats.ReadSupported != null)
                    {
                        // The device type row is new, so only formats added here can belong to it.
                        HashSet<string> addedFormatIds = new HashSet<string>();
                        foreach (DatasetFormat dataSetFormat in typeInfo.DatasetFormats.ReadSupported)
                        {
                            // Format ids are compared as strings; e.g. a type listing the same
                            // read-supported format twice gets one row, not two.
                            var formatId = dataSetFormat.Id.ToString();
                            if (addedFormatIds.Add(formatId))
                            {
                                // Each supported-format row also points to the type's used-format
                                // row passed in by AddDeviceTypes.
                                _dtmCatalogDataset.SupportedDataSetFormats.AddSupportedDataSetFormatsRow(
                                    formatId,
                                    deviceTypeRow,
                                    dataSetFormatRow);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Downloadable categories become required protocols and initialized categories become
        /// supported protocols; any other communication type only creates the protocol row.
        /// </summary>
        private void AddBusCatagories(TypeInfo typeInfo, DTMCatalogDataset.DeviceTypeRow deviceTypeRow)
        {
            if (typeInfo != null)
            {
                if (typeInfo.BusCategories != null)
                {
                    foreach (Fdt.BusCategory busCategory in typeInfo.BusCategories)
                    {
                        DTMCatalogDataset.ProtocolRow protocolRow = GetOrAddProtocol(busCategory.ProtocolId, busCategory.ProtocolName);
                        if (busCategory.CommunicationType == BusCategory.CategoryType.Downloadable)
                        {
                            _dtmCatalogDataset.RequiredProtocols.AddRequiredProtocolsRow(protocolRow, deviceTypeRow);
                        }
                        if (busCategory.CommunicationType == BusCategory.CategoryType.Initialized)
                        {
                            _dtmCatalogDataset.SupportedProtocols.AddSupportedProtocolsRow(protocolRow, deviceTypeRow);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Protocols are shared by id; when several types name the same protocol id, the name from
        /// the first one added is kept.
        /// </summary>
        private DTMCatalogDataset.ProtocolRow GetOrAddProtocol(Guid protocolId, string protocolName)
        {
            DTMCatalogDataset.ProtocolRow protocolRow = _dtmCatalogDataset.Protocol.FindByProtocolID(protocolId);
            if (protocolRow != null)
            {
                return protocolRow;
            }
            DTMCatalogDataset.ProtocolRow newRowProtocol = _dtmCatalogDataset.Protocol.AddProtocolRow(protocolId, protocolName);
            return newRowProtocol;
        }

        /// <summary>
        /// Adds dtm information to catalog data
        /// </summary>
        /// <param name="dtmInfo">dtm information data of fdt 2.0 dtm</param>
        /// <param name="manifestReader">manifest reader for fdt 2.0 dtm</param>
        /// <returns>The newly added DTMInfo row</returns>
        private DTMCatalogDataset.DTMInfoRow AddDtmInfo(
            DtmInfo dtmInfo, IDtmManifestReader manifestReader)
        {
            // Adds the DTMInfo row with its vendor and FDT version rows, then one UiManifest row
            // per UI manifest reference, and returns the DTMInfo row as parent for the device
            // types.
            DtmManifest dtmManifest = manifestReader.GetDtmManifest();

            string name = dtmInfo.Name;
            string version = dtmInfo.Version.ToString();
            string date = string.Empty;
            Guid id = dtmInfo.Id;
            string initData = dtmManifest.DtmInitData;
            string dtmRoot = dtmManifest.DtmRootPath;
            string customDevelopSupport = string.Empty;

            int major = dtmInfo.FdtVersion.Major;
            int minor = dtmInfo.FdtVersion.Minor;
            int build = (dtmInfo.FdtVersion.Build == -1) ? 0 : dtmInfo.FdtVersion.Build;
            int revision = (dtmInfo.FdtVersion.Revision == -1) ? 0 : dtmInfo.FdtVersion.Revision;
            // The normalized version is written back into dtmInfo before it is serialized, so the
            // stored DTM info carries the same version as the FdtVersion row.
            dtmInfo.FdtVersion = new Version(major, minor, build, revision);

            // Throws for versions that are not FDT 2.x, which makes BuildCatalog roll back this
            // manifest before any row of it is added.
            ValidateSupportedFdtVersion(name, new FDTVersion(dtmInfo.FdtVersion));

            string serializedDtmInfo = DataContractHelper.Serialize(dtmInfo);
            string serializedDtmInfoBuilderRef = DataContractHelper.Serialize(dtmManifest.DtmInfoBuilderRef);
            DTMCatalogDataset.DTMVendorRow dtmVendorRow = GetOrAddDtmVendor(dtmInfo.Vendor);
            DTMCatalogDataset.FdtVersionRow fdtVersionRow = GetOrAddFdtVersion(dtmInfo.FdtVersion);
            DTMCatalogDataset.DTMInfoRow newDtmInfoRow =
                _dtmCatalogDataset.DTMInfo.AddDTMInfoRow(
                    name,
                    version,
                    date,
                    dtmVendorRow,
                    customDevelopSupport,
                    serializedDtmInfo,
                    serializedDtmInfoBuilderRef,
                    fdtVersionRow,
                    id,
                    initData,
                    dtmRoot,
                    string.Empty);

            if (dtmManifest.UiManifestRefs != null)
            {
                foreach (UiManifestRef manifestRef in dtmManifest.UiManifestRefs)
                {
                    // Each UI manifest is read from the file named in its reference and stored
                    // serialized with its FDT type name; an exception here rolls back the whole
                    // manifest, DTMInfo row included.
                    DtmUiManifest uiManifest = manifestReader.ReadDtmUiManifest(manifestRef.FileName);
                    string serializedUiManifest = DataContractHelper.Serialize(uiManifest);
                    string uiManifestSystemType = FdtDatatypeHelper.GetFdtAssemblyQualifiedName(uiManifest.GetType());
                    _dtmCatalogDataset.UiManifest.AddUiManifestRow(serializedUiManifest, uiManifestSystemType, newDtmInfoRow);
                }
            }

            return newDtmInfoRow;
        }

        /// <summary>
        /// Logs and throws when the version is not in the FDT 2.x range; the caller relies on the
        /// exception to stop adding the DTM.
        /// </summary>
        private void ValidateSupportedFdtVersion(string name, FDTVersion fdtVersion)
        {
            if (!fdtVersion.IsFdt2X)
            {
                string errorMessage = "DTM with name '" + name + "' - " + RuntimeFrameResources.ArgumentExceptionSupportedVersionOfCatalogEntryIsWrong;
                LogEvent(LogEventTypeEnum.error, errorMessage);
                throw new NotSupportedException(errorMessage);
            }
        }

        /// <summary>
        /// DTM type rows are keyed by the category name, e.g. "Initialized", so all types of one
        /// category share a row.
        /// </summary>
        private DTMCatalogDataset.DTMTypeRow GetOrAddDtmType(string type)
        {
            DTMCatalogDataset.DTMTypeRow dtmTypeRow = _dtmCatalogDataset.DTMType.FindByType(type);
            if (dtmTypeRow != null)
            {
                return dtmTypeRow;
            }
            DTMCatalogDataset.DTMTypeRow newDeviceTypeRow = _dtmCatalogDataset.DTMType.AddDTMTypeRow(type);
            return newDeviceTypeRow;
        }

        /// <summary>
        /// Vendor names match without regard to case using the invariant culture, so "Vendor" and
        /// "VENDOR" share one row and the spelling added first is kept.
        /// </summary>
        private DTMCatalogDataset.DeviceVendorRow GetOrAddDeviceVendor(string vendor)
        {
            DTMCatalogDataset.DeviceVendorRow deviceVendorRow =
                _dtmCatalogDataset.DeviceVendor.FirstOrDefault(v => string.Compare(v.Name, vendor, StringComparison.InvariantCultureIgnoreCase)==0);
            if (deviceVendorRow != null)
            {
                return deviceVendorRow;
            }
            DTMCatalogDataset.DeviceVendorRow newDeviceVendorRow =
                _dtmCatalogDataset.DeviceVendor.AddDeviceVendorRow(vendor);
            return newDeviceVendorRow;
        }

        /// <summary>
        /// Same case-insensitive lookup as for device vendors, but against the separate DTM vendor
        /// table.
        /// </summary>
        private DTMCatalogDataset.DTMVendorRow GetOrAddDtmVendor(string vendor)
        {
            DTMCatalogDataset.DTMVendorRow dtmVendorRow =
                _dtmCatalogDataset.DTMVendor.FirstOrDefault(v => string.Compare(v.Name, vendor, StringComparison.InvariantCultureIgnoreCase) == 0);
            if (dtmVendorRow != null)
            {
                return dtmVendorRow;
            }
            DTMCatalogDataset.DTMVendorRow newDtmVendorRow =
                _dtmCatalogDataset.DTMVendor.AddDTMVendorRow(vendor);
            return newDtmVendorRow;
        }

        private DTMCatalogDataset.FdtVersionRow GetOrAddFdtVersion(Version version)
        {
            DTMCatalogDataset.FdtVersionRow fdtVersion =
                _dtmCatalogDataset.FdtVersion
                .Where(
                    row =>
                        row.Major == version.Major && row.Minor == version.Minor && row.Revision == version.Revision &&
                        row.Build == version.Build)
                .FirstOrDefault();
            if (fdtVersion != null)
            {
                return fdtVersion;
            }
            // The -1 to 0 mapping repeats the normalization so a version passed in with missing
            // parts still produces a four-part row.
            DTMCatalogDataset.FdtVersionRow newFdtVersion =
                _dtmCatalogDataset.FdtVersion.AddFdtVersionRow(
                    version.Major, version.Minor, (version.Build == -1) ? 0 : version.Build,
                    (version.Revision == -1) ? 0 : version.Revision);
            return newFdtVersion;
        }
        #endregion
    }
}
