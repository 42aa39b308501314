/*
 * Builds the FDT 3 part of a DTM catalogue dataset by reading each manifest file that the registry
 * reader lists. Each manifest becomes a DTM info row plus device type, vendor, protocol, dataset
 * format, classification, identification, icon and bitmap rows. BuildCatalog walks the manifest
 * list and raises events that let listeners skip a DTM. It then calls UpdateDtmInfoData and
 * AddDeviceTypeInfo, which fans out into the helper methods, while the Get...Row helpers reuse an
 * existing shared row or add a new one. Each DTM's rows are committed with AcceptChanges on
 * success or undone with RejectChanges on any exception, so a broken DTM leaves only an error
 * entry, a log entry and an event. After the loop the FDT 3 modification flag row is stamped and
 * the device ident manager is told to confirm, or after Cancel to discard, its update; the fields
 * BuildCatalog sets are shared state that the helpers read during the build.
 */
namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    using MelmeNix.DtmRuntime.Fdt3.Callback.Functions;
    using MelmeNix.DtmRuntime.Fdt3.Resources;
    using MelmeNix.DtmRuntime.Registration;
    using MelmeNix.Interfaces.Fdt3.ApplicationModel.Management;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.Persistence.Utilities;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.Utilities.Fdt3;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Globalization;
    using System.IO;
    using System.Linq;

    /// <summary>
    /// Provides functionality to query a catalogue of all installed DTM on a system
    /// </summary>
    internal class CatalogBuilderFdt3 : BaseAspectsFdt3, IDisposable, ICatalogBuilder
    {
        /// <summary>
        /// Manifest file names from the registry reader, loaded on first use by
        /// FillManifestFileNamesChache and then kept for the life of the instance, so
        /// InstalledDtmCount and BuildCatalog see the same list.
        /// </summary>
        private string[] _manifestFileNames;

        private readonly IFdtRegistryReaderFdt3 _registryReader;
        private readonly StandardSerializer _serializer;
        /// <summary>
        /// Both caches are emptied at the start and at the end of BuildCatalog.
        /// </summary>
        private readonly Dictionary<Guid, Fdt.Dtm.DtmInfo> _dtmInfoObjectCache;
        private readonly Dictionary<Guid, Fdt.Dtm.TypeInfo> _dtmTypeInfoObjectCache;

        /// <summary>
        /// Target dataset handed to BuildCatalog; every helper method writes into it, so they
        /// depend on BuildCatalog having set it first.
        /// </summary>
        private DTMCatalogDataset _dsCatalog;
        /// <summary>
        /// Collects device ident data during a build and is confirmed or discarded at its end,
        /// after which BuildCatalog sets it to null, so one instance serves one build with the
        /// manager given to the constructor.
        /// </summary>
        private IDeviceIdentInfoManagerFdt3 _deviceIdentManager;
        private IDtmCatalogData _catalogDataProvider;
        /// <summary>
        /// Supplies the known types passed to the serializer together with each device ident info.
        /// </summary>
        private IKnownTypesAnalyzer _knownTypesAnalyzer;
        /// <summary>
        /// Percentage of manifests started so far, computed in BuildCatalog and reused unchanged by
        /// the per-type progress messages of AddDeviceTypeInfo.
        /// </summary>
        private int _buildProgress;
        /// <summary>
        /// File name without directory of the manifest in progress, used in error texts and
        /// progress messages.
        /// </summary>
        private string _currentDTMFileName;
        #region Events

        /// <summary>
        /// Raised after the info builder of a DTM is obtained; if the args report
        /// UseForDTMCatalogue as false once the handlers have run, the DTM is left out of the
        /// catalogue.
        /// </summary>
        public event DTMCatalogFoundDtmLoadedEventHandler FoundDtmLoaded;

        /// <summary>
        /// Forwarded from each manifest reader's own FoundDtmCreated event, with this builder as
        /// sender.
        /// </summary>
        public event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated;

        /// <summary>
        /// Raised first for each manifest, before the info builder is requested, with the same
        /// UseForDTMCatalogue veto.
        /// </summary>
        public event DTMCatalogFoundDtmEventHandler FoundDtm;

        /// <summary>
        /// Raised once per manifest with the overall percentage and, for DTMs with more than one
        /// type, once more per type.
        /// </summary>
        public event EventHandler<BuildProgressEventArgs> BuildProgress;

        /// <summary>
        /// Raised with the manifest path and message when a DTM fails and its rows are rolled back.
        /// </summary>
        public event DTMErrorEventHandler DtmError;

        #endregion Events

        #region Properties 

        /// <summary>
        /// Device type rows added by the last build, keyed by DeviceTypeID.
        /// </summary>
        public Dictionary<int, DTMCatalogDataset.DeviceTypeRow> AddedDeviceTypeRows { get; private set; }

        public List<FoundDtmDeviceTypeInfo> FoundDtmDeviceTypes { get; private set; }

        /// <summary>
        /// One text per manifest that failed in the last build, without the exception details.
        /// </summary>
        public List<string> Errors { get; private set; }

        public int InstalledDtmCount
        {
            // Reading the count fills the manifest cache, which the next BuildCatalog then reuses.
            get { return FillManifestFileNamesChache().Length; }
        }

        /// <summary>
        /// Set by Cancel and polled before each manifest; BuildCatalog resets it to false when it
        /// ends a cancelled build.
        /// </summary>
        public bool IsCancelled { get; private set; }
        #endregion Properties

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="CatalogBuilderFdt3"/> class.
        /// </summary>
        /// <param name="runtimecontext">The runtimecontext.</param>
        /// <param name="deviceIdentManager">The device ident manager.</param>
        public CatalogBuilderFdt3(IBaseAspects runtimecontext, IDeviceIdentInfoManagerFdt3 deviceIdentManager)
            : base(runtimecontext)
        {
            InternalFactoryFdt3.InitializeClrExtension(runtimecontext);
            _deviceIdentManager = deviceIdentManager;
            _registryReader = IocContainer.Resolve<IFdtRegistryReaderFdt3>(true);
            _dtmInfoObjectCache = new Dictionary<Guid, Fdt.Dtm.DtmInfo>();
            _dtmTypeInfoObjectCache = new Dictionary<Guid, Fdt.Dtm.TypeInfo>();
            _serializer = new StandardSerializer(null);
            _knownTypesAnalyzer = UtilitiesFactory.CreateKnownTypesAnalyzer(false);
        }

        #endregion Constructor

        #region Methods

        public void Dispose()
        {
        }

        /// <summary>
        /// Gets all installed dtms's meta data.
        /// </summary>
        /// <param name="count">The count.</param>
        /// <param name="maximalCount">The maximal count.</param>
        /// <param name="dsCatalog">The ds catalog.</param>
        public void BuildCatalog(ref int count, int maximalCount, DTMCatalogDataset dsCatalog)
        {
            // count is passed by ref: it is raised once per manifest started and the caller sees
            // the final value, while maximalCount is the denominator of the progress percentage.
            _dsCatalog = dsCatalog;
            _catalogDataProvider = IocContainer.Resolve<IDtmCatalogData>(true);

            // The result collections are replaced at the start of each build, so they hold only
            // the last build's results and are null before the first one.
            FoundDtmDeviceTypes = new List<FoundDtmDeviceTypeInfo>();
            AddedDeviceTypeRows = new Dictionary<int, DTMCatalogDataset.DeviceTypeRow>();
            Errors = new List<string>();
            _dtmInfoObjectCache.Clear();
            _dtmTypeInfoObjectCache.Clear();

            // Manifests are handled one at a time in the order of the cached array.
            foreach (string manifestFileName in FillManifestFileNamesChache())
            {
                // Rows and found types of the current DTM are gathered locally and merged into the
                // public results only after the DTM finished without exception, so a failed DTM
                // adds nothing to them.
                var localAddedDevTypesRows = new List<DTMCatalogDataset.DeviceTypeRow>();
                var localFoundDevTypes = new List<FoundDtmDeviceTypeInfo>();
                _currentDTMFileName = Path.GetFileName(manifestFileName);

                try
                {
                    // A Cancel takes effect at the next manifest; break skips to the post-loop
                    // step where a cancelled build is discarded.
                    if (IsCancelled)
                    {
                        break;
                    }

                    count++;
                    // Integer percentage: count 3 of maximalCount 12 gives 300 / 12 = 25. A
                    // maximalCount of zero throws DivideByZeroException here, inside the try, so
                    // it is handled like a failing DTM.
                    _buildProgress = (count * 100) / maximalCount;
                    OnBuildProgress(_buildProgress, _currentDTMFileName);

                    // read the manifest of this dtm and create the info object
                    using (var reader = _registryReader.ReadDtmManifest(manifestFileName))
                    {
                        // The handler forwards the reader's event with this builder as sender; the
                        // subscription lives only as long as the reader, which the using block
                        // disposes.
                        reader.FoundDtmCreated += (sender, args) =>
                        {
                            var eh = FoundDtmCreated;
                            if (eh != null)
                            {
                                eh(this, args);
                            }
                        };
                        Fdt.Deployment.DtmManifest manifest = reader.GetDtmManifest();

                        var foundDtmEventArgs = new FoundFdt3DtmEventArgs(manifest);
                        OnFoundDtm(foundDtmEventArgs);

                        // A FoundDtm listener can turn this DTM down before its info builder is
                        // loaded; nothing is then added for it and the loop goes on.
                        if (foundDtmEventArgs.UseForDTMCatalogue)
                        {
                            Fdt.Dtm.IDtmInfoBuilder2 infoBuilder = reader.GetDtmInfoBuilder();

                            var foundDtmLoadedEventArgs = new FoundFdt3DtmLoadedEventArgs(manifest, infoBuilder);
                            OnFoundDtmLoaded(foundDtmLoadedEventArgs);

                            // Second chance to turn the DTM down, now with the loaded info builder
                            // available to the listener.
                            if (foundDtmLoadedEventArgs.UseForDTMCatalogue)
                            {
                                Fdt.Dtm.DtmInfo dtmInfo = infoBuilder.GetDtmInfo();
                                Fdt.FdtList<Fdt.Dtm.TypeInfo> types = reader.GetSupportedTypes();
                                // The DTM row is added first because every device type row
                                // references it; UpdateDtmInfoData also throws for a DTM that is
                                // not FDT 3.x, which ends in the catch below.
                                DTMCatalogDataset.DTMInfoRow dtmInfoRow = UpdateDtmInfoData(dtmInfo, reader);

                                AddDeviceTypeInfo(
                                    infoBuilder.StaticFunctions, 
                                    types, 
                                    dtmInfoRow, 
                                    reader, 
                                    localAddedDevTypesRows, 
                                    localFoundDevTypes);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    string dtmFile = _currentDTMFileName;
                    // Errors gets a short text with the file name only, while the log entry and
                    // the DtmError event also carry the exception message.
                    Errors.Add(string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2CatalogBuilderBuildCatalogExceptionDtmCanNotBeReadFromManifestFile, dtmFile));

                    var errorMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.Fdt2CatalogBuilderBuildCatalogExceptionAnErrorOccuredWhileAnalyzingDtmFromManifestFile, dtmFile, ex.Message);
                    LogEvent(Runtime.LogEventTypeEnum.Exception, errorMessage, ex);

                    // recover DTM info and DTM types from complete insert in case of exception
                    _dsCatalog.RejectChanges();

                    // RejectChanges undoes every row change since the last AcceptChanges, which
                    // ran after the previous successful DTM, so only this DTM's rows are removed
                    // before the loop moves on.
                    OnDtmError(this, manifestFileName, errorMessage);
                    continue;
                }

                // successfully finished creating DTM catalogue parts for current DTM
                FoundDtmDeviceTypes.AddRange(localFoundDevTypes);
                foreach (var addedDevTypeRow in localAddedDevTypesRows)
                {
                    // DeviceTypeID is read from the row after it was added to the dataset.
                    AddedDeviceTypeRows.Add(addedDevTypeRow.DeviceTypeID, addedDevTypeRow);
                }

                // Committing here makes this DTM's rows survive a RejectChanges caused by a later
                // failing DTM.
                _dsCatalog.AcceptChanges();
            }

            _dtmInfoObjectCache.Clear();
            _dtmTypeInfoObjectCache.Clear();

            // One modification flag row exists per FDT major version; the one for version 3 is
            // reused or created.
            DTMCatalogDataset.DTMModificationFlagRow lastUpdateRow = dsCatalog.DTMModificationFlag.FirstOrDefault(x => x.FdtMajorVersion == 3);
            if (lastUpdateRow == null)
            {
                lastUpdateRow = _dsCatalog.DTMModificationFlag.NewDTMModificationFlagRow();
                lastUpdateRow.FdtMajorVersion = 3;
                _dsCatalog.DTMModificationFlag.AddDTMModificationFlagRow(lastUpdateRow);
            }

            // Stamps the row with the registry reader's modification time, formatted with
            // Fdt3Constants.LastUpdateTagFormat.
            lastUpdateRow.LastUpdateTag = _registryReader.ReadDtmModificationDateTime().ToString(Fdt3Constants.LastUpdateTagFormat);

            // RejectChanges reverts only what changed since the last AcceptChanges, so DTMs
            // already committed stay in the dataset while the flag row update is undone and the
            // device ident manager discards its collected idents.
            if (IsCancelled)
            {
                IsCancelled = false;
                _dsCatalog.RejectChanges();
                _deviceIdentManager.DiscardUpdate();
                _deviceIdentManager = null;
                return;
            }

            // Normal end: commit the flag row and confirm the device ident update collected during
            // the build.
            _dsCatalog.AcceptChanges();
            _deviceIdentManager.ConfirmUpdate();
            _deviceIdentManager = null;
        }

        /// <summary>
        /// Cancels this instance.
        /// </summary>
        public void Cancel()
        {
            IsCancelled = true;
        }

        /// <summary>
        /// Reads the list once; a null from the reader becomes an empty array, so a build then
        /// handles no DTMs and InstalledDtmCount returns 0 without a null check.
        /// </summary>
        private string[] FillManifestFileNamesChache()
        {
            if (_manifestFileNames == null)
            {
                _manifestFileNames = _registryReader.GetDtmManifestFileNames();

                if (_manifestFileNames == null)
                {
                    _manifestFileNames = new string[0];
                }
            }

            return _manifestFileNames;
        }

        /// <summary>
        /// Takes the id of the first icon whose semantic info matches the conceptual image
        /// semantic; with no icons or no match the device picture id is an empty string.
        /// </summary>
        private static string GetConceptualImageId(Fdt.Dtm.TypeInfo typeInfo, Fdt.SemanticInfo conceptualImage)
        {
            var icon = typeInfo.Icons == null ? default(Fdt.Dtm.FdtIconInfo) : typeInfo.Icons.FirstOrDefault(x => Fdt3Semantics.Matching(x.SemanticInfo, conceptualImage));
            return icon == null ? string.Empty : icon.Id;
        }

        private void OnFoundDtm(FoundFdt3DtmEventArgs eventArgs)
        {
            var eh = FoundDtm;
            if (eh != null)
            {
                eh(this, eventArgs);
            }
        }

        private void OnFoundDtmLoaded(FoundFdt3DtmLoadedEventArgs eventArgs)
        {
            var eh = FoundDtmLoaded;
            if (eh != null)
            {
                eh(this, eventArgs);
            }
        }

        private void OnBuildProgress(int progress, string message)
        {
            var eh = BuildProgress;
            if (eh != null)
            {
                eh(this, new BuildProgressEventArgs(progress, message));
            }
        }

        /// <summary>
        /// Called when dtm error raise.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmfileName">Name of the dtmfile.</param>
        /// <param name="errorMessage">The error message.</param>
        private void OnDtmError(object sender, string dtmfileName, string errorMessage)
        {
            var eh = DtmError;
            if (eh != null)
            {
                eh(sender, dtmfileName, errorMessage);
            }
        }

        /// <summary>
        /// Add device type data
        /// </summary>
        private void AddDeviceTypeInfo(
            Fdt.Dtm.Functions.IStaticFunctionInformation staticFunctionInformation,
            IEnumerable<Fdt.Dtm.TypeInfo> typeInfos,
            DTMCatalogDataset.DTMInfoRow dtmInfoRow,
            IDtmManifestReaderFdt3 reader,
            List<DTMCatalogDataset.DeviceTypeRow> localAddedDevTypesRows,
            List<FoundDtmDeviceTypeInfo> localFoundDevTypes)
        {
            // A null type list adds no device type rows, leaving the DTM row as the only row for
            // this DTM.
            if (typeInfos != null)
            {
                // progress per dtm is getting added to current global progress of registry directory check
                var dtmTypesPartialProgress = 1;

                // Materialized once so the count and the loop see the same items.
                List<Fdt.Dtm.TypeInfo> list = typeInfos.ToList();

                int typeInfosCount = list.Count;
                // A DTM with a single type gets no extra progress event, since the per-manifest
                // event already covers it.
                bool registryProgressIsRaised = typeInfosCount > 1;

                foreach (Fdt.Dtm.TypeInfo typeInfo in list)
                {
                    DTMCatalogDataset.DeviceVendorRow vendorRow = GetDeviceVendorRow(typeInfo.ProductManufacturerName);

                    // Throws NotSupportedException for a type with neither a master nor a slave
                    // category, which rolls back the whole DTM in BuildCatalog.
                    Fdt.Dtm.DtmCategory category = GetBusCategory(typeInfo.BusCategories);
                    // DTM type rows are keyed by the category name, for example "Mixed" for a type
                    // with both master and slave categories.
                    DTMCatalogDataset.DTMTypeRow typeRow = GetTypeRow(category.ToString());

                    // The full type info is kept as a base64 serialized blob in the row next to
                    // the searchable columns.
                    string typeInfoBlob = Convert.ToBase64String(_serializer.Serialize(typeInfo, null));

                    string devicePictureId = GetConceptualImageId(typeInfo, Fdt3Semantics.ConceptualImage);

                    DTMCatalogDataset.DataSetFormatRow usedDatasetFormat = GetUsedDatasetFormat(typeInfo);

                    // Stays null when the info builder has no static function information or has
                    // none for this type, and the row then stores null.
                    string staticFunctionBlob = null;
                    if (staticFunctionInformation != null)
                    {
                        Fdt.Dtm.Functions.StaticFunctionInfo staticFunctionInfo = staticFunctionInformation.GetStaticFunctions(typeInfo);
                        if (staticFunctionInfo != null)
                        {
                            staticFunctionBlob = Convert.ToBase64String(_serializer.Serialize(staticFunctionInfo, null));
                        }
                    }

                    // The row references the vendor, DTM type, used dataset format and DTM info
                    // rows resolved above; a missing Date is stored as an empty string.
                    DTMCatalogDataset.DeviceTypeRow devTypeInfoRow = _dsCatalog.DeviceType.AddDeviceTypeRow(
                        typeInfo.ProductName, typeInfo.ProductRevision,
                        typeInfo.Date ?? string.Empty, vendorRow, typeRow,
                        typeInfo.Id, string.Empty,
                        typeInfoBlob, devicePictureId, usedDatasetFormat, dtmInfoRow,
                        staticFunctionBlob, string.Empty);

                    localAddedDevTypesRows.Add(devTypeInfoRow);

                    // Only the first entry returned is used, for the single row passed in.
                    IDeviceTypeInfoEntry[] devTypeInfoEntries = _catalogDataProvider.CreateDeviceTypeInfos(new[] { devTypeInfoRow });
                    var devTypeInfo = new FoundDtmDeviceTypeInfo(devTypeInfoRow.DeviceTypeID, devTypeInfoEntries[0]);
                    localFoundDevTypes.Add(devTypeInfo);

                    AddProtocolInformations(typeInfo, devTypeInfoRow);
                    AddSupportedDatasetFormats(typeInfo, devTypeInfoRow, usedDatasetFormat);
                    AddDeviceClassificationData(typeInfo, devTypeInfoRow);

                    // Identification rows reference the new device type row, so they are added
                    // after it.
                    AddDeviceIdentInfos(typeInfo, devTypeInfoRow, reader);
                    AddDeviceIcons(typeInfo, reader);
                    // Icon and bitmap failures are logged inside these methods and do not roll
                    // back the DTM.
                    AddBitmaps(typeInfo, reader);

                    if (!registryProgressIsRaised)
                    {
                        continue;
                    }

                    // For the second of three types the message gets counter value 2 and total 3,
                    // formatted with the current file name.
                    var additionalStatusMessageInformation = string.Format(DtmRuntimeFdt3Resources.Fdt2CatalogBuilderTypeProgressMessageFormat, _currentDTMFileName, dtmTypesPartialProgress++, typeInfosCount);

                    OnBuildProgress(_buildProgress, additionalStatusMessageInformation);
                }
            }
        }

        /// <summary>
        /// Stores each listed icon under the type id and icon id. Any exception stops the remaining
        /// icons and is logged as an error with the product name but not passed on, so icons stored
        /// before it remain and the DTM still counts as read.
        /// </summary>
        private void AddDeviceIcons(Fdt.Dtm.TypeInfo dtmType, IDtmManifestReaderFdt3 reader)
        {
            try
            {
                if (dtmType.Icons != null)
                {
                    foreach (var fdtIconInfo in dtmType.Icons)
                    {
                        var icon = reader.GetFdtIcon(fdtIconInfo.Id);
                        var catalogIcon = new DTMCatalogIcon(dtmType.Id, fdtIconInfo.Id, icon);
                        _dsCatalog.StoreIcon(catalogIcon);
                    }
                }
            }
            catch (Exception ex)
            {
                var message = string.Format(DtmRuntimeFdt3Resources.Fdt2CatalogBuilderErrorStoreDeviceIcons, dtmType.ProductName);
                LogEvent(Runtime.LogEventTypeEnum.Error, message, ex);
            }
        }

        /// <summary>
        /// Stores each listed bitmap under an FdtImageId of type id and bitmap id, with the same
        /// rule: the first exception ends the loop, is logged and is not passed on.
        /// </summary>
        private void AddBitmaps(Fdt.Dtm.TypeInfo dtmType, IDtmManifestReaderFdt3 reader)
        {
            try
            {
                Fdt.FdtList<Fdt.Dtm.FdtBitmapInfo> bitmaps = dtmType.Bitmaps;
                if (bitmaps != null)
                {
                    foreach (Fdt.Dtm.FdtBitmapInfo fdtBitmap in bitmaps)
                    {
                        Bitmap bitmap = reader.GetFdtBitmap(fdtBitmap.Id);
                        var imageId = new FdtImageId(dtmType.Id, fdtBitmap.Id);
                        _dsCatalog.AddBitmap(imageId, bitmap);
                    }
                }
            }
            catch (Exception ex)
            {
                var message = string.Format(DtmRuntimeFdt3Resources.Fdt2CatalogBuilderErrorStoreDeviceBitmaps, dtmType.ProductName);
                LogEvent(Runtime.LogEventTypeEnum.Error, message, ex);
            }
        }

        /// <summary>
        /// Folds the categories into one value: [Slave, Slave] gives Slave and [Master, Slave]
        /// gives Mixed. Categories of any other communication type are ignored, and a list with no
        /// master or slave entry throws.
        /// </summary>
        private Fdt.Dtm.DtmCategory GetBusCategory(Fdt.FdtList<Fdt.BusCategory> busCategories)
        {
            bool isSlave = false;
            bool isMaster = false;
            foreach (var category in busCategories)
            {
                if (category.CommunicationType == Fdt.BusCategory.CategoryType.Slave)
                {
                    isSlave = true;
                }
                else if (category.CommunicationType == Fdt.BusCategory.CategoryType.Master)
                {
                    isMaster = true;
                }
            }

            if (isMaster && isSlave)
            {
                return Fdt.Dtm.DtmCategory.Mixed;
            }

            if (isSlave)
            {
                return Fdt.Dtm.DtmCategory.Slave;
            }

            if (isMaster)
            {
                return Fdt.Dtm.DtmCategory.Master;
            }

            throw new NotSupportedException("No bus category set in DTM type.");
        }

        /// <summary>
        /// Add device ident info
        /// </summary>
        private void AddDeviceIdentInfos(Fdt.Dtm.TypeInfo typeInfo, DTMCatalogDataset.DeviceTypeRow row, IDtmManifestReaderFdt3 reader)
        {
            if (typeInfo == null || typeInfo.BusCategories == null)
            {
                return;
            }

            // Only master categories are asked for ident info, with one reader query per category.
            IEnumerable<Fdt.BusCategory> masterCategories = typeInfo.BusCategories.Where(x => x.CommunicationType == Fdt.BusCategory.CategoryType.Master);
            foreach (var busCategory in masterCategories)
            {
                Fdt.FdtList<Fdt.Dtm.DeviceIdentInfo> deviceIdentInfoList = reader.GetDeviceIdentInfo(typeInfo.Id, busCategory);
                // A null list from the reader ends the whole method, so master categories after it
                // are not queried.
                if (deviceIdentInfoList == null)
                {
                    return;
                }

                // The manager gets each list with the type id and the bus protocol derived from
                // the category, while the dataset gets one serialized row per ident info.
                _deviceIdentManager.AddDeviceIdents(deviceIdentInfoList, typeInfo.Id, Fdt3DatatypeHelper.ToBusProtocol(busCategory));

                foreach (Fdt.Dtm.DeviceIdentInfo deviceIdentInfo in deviceIdentInfoList)
                {
                    // The known types found in each ident info are passed to the serializer along
                    // with it.
                    IReadOnlyCollection<Type> knownTypes = _knownTypesAnalyzer.GetKnownTypes<Fdt.Dtm.DeviceIdentInfo>(deviceIdentInfo);
                    var serializedData = Convert.ToBase64String(_serializer.Serialize(deviceIdentInfo, knownTypes));

                    // Each row holds the base64 ident info, links to the device type row and
                    // records the category's protocol id.
                    _dsCatalog.DeviceIdentification.AddDeviceIdentificationRow(
                        serializedData, null, row, busCategory.ProtocolId, string.Empty);
                }
            }
        }

        /// <summary>
        /// Add device classification data
        /// </summary>
        private void AddDeviceClassificationData(Fdt.Dtm.TypeInfo typeInfo, DTMCatalogDataset.DeviceTypeRow row)
        {
            // Device classifications take precedence: a device type info with classifications
            // returns after adding them, and module classifications are only looked at otherwise.
            // Both kinds go into the same DeviceClassification table as id and domain id strings.
            var deviceTypeInfo = typeInfo as Fdt.Dtm.DeviceTypeInfo;
            if (deviceTypeInfo != null && deviceTypeInfo.DeviceClassifications != null)
            {
                foreach (var deviceClassification in deviceTypeInfo.DeviceClassifications)
                {
                    _dsCatalog.DeviceClassification.AddDeviceClassificationRow(deviceClassification.Id.ToString(), deviceClassification.DomainId.ToString(), row);
                }

                return;
            }

            var moduleTypeInfo = typeInfo as Fdt.Dtm.ModuleTypeInfo;
            if (moduleTypeInfo != null && moduleTypeInfo.ModuleClassifications != null)
            {
                foreach (var classification in moduleTypeInfo.ModuleClassifications)
                {
                    _dsCatalog.DeviceClassification.AddDeviceClassificationRow(classification.Id.ToString(), classification.DomainId.ToString(), row);
                }
            }
        }

        private DTMCatalogDataset.DataSetFormatRow GetUsedDatasetFormat(Fdt.Dtm.TypeInfo typeInfo)
        {
            // Returns null when the type has no dataset formats, and the device type row then
            // references no format. Otherwise the used format's row is shared across types and
            // added the first time its id is seen.
            if (typeInfo != null && typeInfo.DatasetFormats != null)
            {
                var formatId = typeInfo.DatasetFormats.Used.Id;
                var usedDatasetFormatRow = _dsCatalog.DataSetFormat.FindByFormatID(formatId);
                if (usedDatasetFormatRow == null)
                {
                    usedDatasetFormatRow = _dsCatalog.DataSetFormat.AddDataSetFormatRow(formatId, string.Empty);
                }

                return usedDatasetFormatRow;
            }

            return null;
        }

        private void AddSupportedDatasetFormats(
            Fdt.Dtm.TypeInfo typeInfo, DTMCatalogDataset.DeviceTypeRow row, DTMCatalogDataset.DataSetFormatRow usedDatasetFormat)
        {
            // The used format is found first by GetUsedDatasetFormat. Here a supported-format row
            // is added once for each readable format of this (new) device type row.
            if (typeInfo != null && typeInfo.DatasetFormats != null && typeInfo.DatasetFormats.ReadSupported != null)
            {
                // Duplicate ids in ReadSupported are added only once: ids A, B, A give two rows,
                // each also referencing the used format.
                var addedFormatIds = new HashSet<string>();
                foreach (var ds in typeInfo.DatasetFormats.ReadSupported)
                {
                    var formatId = ds.Id.ToString();
                    if (addedFormatIds.Add(formatId))
                    {
                        _dsCatalog.SupportedDataSetFormats.AddSupportedDataSetFormatsRow(formatId, row, usedDatasetFormat);
                    }
                }
            }
        }

        private void AddProtocolInformations(Fdt.Dtm.TypeInfo typeInfo, DTMCatalogDataset.DeviceTypeRow row)
        {
            if (typeInfo != null && typeInfo.BusCategories != null)
            {
                foreach (var busCategory in typeInfo.BusCategories)
                {
                    var protocolRow = GetProtocolRow(busCategory.ProtocolId, busCategory.ProtocolName);
                    // Master categories (the protocols the DTM's channels offer) are recorded as
                    // supported protocols and slave categories as required protocols. Protocol rows
                    // are shared and keyed by protocol id, so the name from the first DTM that uses
                    // an id is the one kept.
                    if (busCategory.CommunicationType == Fdt.BusCategory.CategoryType.Master)
                    {
                        _dsCatalog.SupportedProtocols.AddSupportedProtocolsRow(protocolRow, row);
                    }

                    if (busCategory.CommunicationType == Fdt.BusCategory.CategoryType.Slave)
                    {
                        _dsCatalog.RequiredProtocols.AddRequiredProtocolsRow(protocolRow, row);
                    }
                }
            }
        }

        private DTMCatalogDataset.ProtocolRow GetProtocolRow(Guid protocolId, string protocolName)
        {
            DTMCatalogDataset.ProtocolRow protocolRow = _dsCatalog.Protocol.FindByProtocolID(protocolId);
            if (protocolRow != null)
            {
                return protocolRow;
            }

            return _dsCatalog.Protocol.AddProtocolRow(protocolId, protocolName);
        }

        #region DTMCatalogDataset Methods

        /// <summary>
        /// Get or create DtmInfo data for specific DtmInfo object.
        /// </summary>
        /// <param name="dtmInfo">The DTM info.</param>
        /// <param name="reader">The reader.</param>
        /// <returns>DtmInfo row.</returns>
        private DTMCatalogDataset.DTMInfoRow UpdateDtmInfoData(Fdt.Dtm.DtmInfo dtmInfo, IDtmManifestReaderFdt3 reader)
        {
            // Reads the manifest again from the reader for the init data, the info builder
            // reference and the UI manifest references.
            Fdt.Deployment.DtmManifest manifest = reader.GetDtmManifest();

            string name = dtmInfo.Name;
            string version = dtmInfo.Version.ToString();
            string displayValue = string.Empty;
            var dtmId = dtmInfo.Id;
            string dtmInitData = manifest.DtmInitData;
            string dtmRootPath = reader.DtmRootPath;
            string dtmUserName = string.Empty;

            int major = dtmInfo.FdtVersion.Major;
            int minor = dtmInfo.FdtVersion.Minor;
            // System.Version reports -1 for parts that were not given; they become 0, so 3.1
            // becomes 3.1.0.0. The result is written back into dtmInfo, so the serialized blob and
            // the version row agree.
            int build = dtmInfo.FdtVersion.Build == -1 ? 0 : dtmInfo.FdtVersion.Build;
            int revision = dtmInfo.FdtVersion.Revision == -1 ? 0 : dtmInfo.FdtVersion.Revision;
            dtmInfo.FdtVersion = new Version(major, minor, build, revision);
            // Logs and throws for a DTM whose FDT version is not 3.x; BuildCatalog catches it and
            // rolls the DTM back.
            CheckFdtSupported(name, new FDTVersion(dtmInfo.FdtVersion));

            string dtmInfoBlob = Convert.ToBase64String(_serializer.Serialize(dtmInfo, null));
            // The info builder reference from the manifest is stored as a second blob next to the
            // DtmInfo blob.
            string factoryInfoBlob = Convert.ToBase64String(_serializer.Serialize(manifest.DtmInfoBuilderRef, null));

            var vendorRow = GetDtmVendorRow(dtmInfo.Vendor);
            var fdtVersionRow = GetFdtVersionRow(dtmInfo.FdtVersion);

            // A new DTM info row is added for each DTM without any lookup, whereas the vendor and
            // version rows are shared.
            var row = _dsCatalog.DTMInfo.AddDTMInfoRow(
                name, version, displayValue, vendorRow, dtmUserName, dtmInfoBlob,
                factoryInfoBlob, fdtVersionRow, dtmId.ToString(), dtmInitData, dtmRootPath, string.Empty);

            // Each UI manifest reference is read through the reader and stored as a serialized row
            // linked to the new DTM row; an exception here reaches BuildCatalog and rolls the DTM
            // back.
            if (manifest.UiManifestRefs != null)
            {
                foreach (var manifestRef in manifest.UiManifestRefs)
                {
                    var dtmManifest = reader.ReadDtmUiManifest(manifestRef);
                    var uiManifestBlob = Convert.ToBase64String(_serializer.Serialize(dtmManifest, null));
                    _dsCatalog.UiManifest.AddUiManifestRow(uiManifestBlob, null, row);
                }
            }

            return row;
        }

        private void CheckFdtSupported(string dtmName, FDTVersion fdt)
        {
            if (!fdt.IsFdt3X)
            {
                string message = DtmRuntimeFdt3Resources.ErrorMsgCheckMinimalFdtVersion + dtmName + " - " + DtmRuntimeFdt3Resources.ArgumentExceptionSupportedVersionOfCatalogEntryIsWrong;

                LogEvent(Runtime.LogEventTypeEnum.Error, message);
                throw new NotSupportedException(message);
            }
        }

        /// <summary>
        /// Get or create DTMType data for specific DtmTypeInfo type.
        /// </summary>
        /// <param name="type">The type.</param>
        /// <returns>DTMType row.</returns>
        private DTMCatalogDataset.DTMTypeRow GetTypeRow(string type)
        {
            var currentRow = _dsCatalog.DTMType.FindByType(type);
            if (currentRow != null)
            {
                return currentRow;
            }

            return _dsCatalog.DTMType.AddDTMTypeRow(type);
        }

        /// <summary>
        /// Get or create DeviceVendor data for specific DeviceVendor name.
        /// </summary>
        /// <param name="vendorName">Name of the vendor.</param>
        /// <returns>DeviceVendor row.</returns>
        private DTMCatalogDataset.DeviceVendorRow GetDeviceVendorRow(string vendorName)
        {
            string value = vendorName;
            // Vendors match by name ignoring case under invariant rules, so "Vendor" and "VENDOR"
            // share one row, which keeps the spelling added first.
            var row = _dsCatalog.DeviceVendor.FirstOrDefault(id => string.Compare(id.Name, value, StringComparison.InvariantCultureIgnoreCase) == 0);
            if (row != null)
            {
                return row;
            }

            return _dsCatalog.DeviceVendor.AddDeviceVendorRow(vendorName);
        }

        /// <summary>
        /// Get or create DtmVendor data for specific DtmVendor name.
        /// </summary>
        /// <param name="dtmVendor">The DTM vendor.</param>
        /// <returns>DtmVendor row.</returns>
        private DTMCatalogDataset.DTMVendorRow GetDtmVendorRow(string dtmVendor)
        {
            string value = dtmVendor;
            // Same case-insensitive rule as for device vendors, applied to the separate DTMVendor
            // table.
            DTMCatalogDataset.DTMVendorRow row = _dsCatalog.DTMVendor.FirstOrDefault(id => string.Compare(id.Name, value, StringComparison.InvariantCultureIgnoreCase) == 0);
            if (row != null)
            {
                return row;
            }

            return _dsCatalog.DTMVendor.AddDTMVendorRow(dtmVendor);
        }

        /// <summary>
        /// Get or create FdtVersion data for specific version FdtVersion.
        /// </summary>
        /// <param name="version">The version.</param>
        /// <returns>FDTVersion row.</returns>
        private DTMCatalogDataset.FdtVersionRow GetFdtVersionRow(Version version)
        {
            var currentVersion = version;
            // A row is reused only when all four parts match; UpdateDtmInfoData passes a version
            // whose build and revision are already 0 or more.
            DTMCatalogDataset.FdtVersionRow row = _dsCatalog.FdtVersion.Where(x =>
                    x.Major == currentVersion.Major &&
                    x.Minor == currentVersion.Minor &&
                    x.Revision == currentVersion.Revision &&
                    x.Build == currentVersion.Build).
                FirstOrDefault();
            if (row != null)
            {
                return row;
            }

            return _dsCatalog.FdtVersion.AddFdtVersionRow(
                currentVersion.Major,
                currentVersion.Minor,
                currentVersion.Build == -1 ? 0 : currentVersion.Build,
                currentVersion.Revision == -1 ? 0 : currentVersion.Revision);
        }

        #endregion DTMCatalogDataset Methods

        #endregion Methods
    }
}
