/*
 * Builds the FDT 1.x part of a DTM catalog dataset from the DTMs that an injected info reader
 * enumerates. BuildCatalog walks the reader's entries one at a time. It raises events so
 * subscribers can drop a DTM before and after it is loaded. It then validates the DTM's
 * information XML and turns each device-type element into linked rows: vendors, DTM type,
 * protocols, languages, data-set formats, icon and identification. Each DTM's rows are committed
 * with AcceptChanges on success and rolled back with RejectChanges on failure. After the loop the
 * device identification builder is finalized, the modification flag is stamped and the found
 * device-type infos are produced. The progress value, the cancel flag, the added-rows dictionary,
 * the error list and the identification builder are shared state that lives across one
 * BuildCatalog call.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Xml;
using Fdt.Dtm;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Tools;
using MelmeNix.Runtime.Utilities;
using FdtCategories = MelmeNix.Runtime.Utilities.FdtCategories;
using MelmeNix.Runtime.Utilities.Fdt1;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    /// <summary>
    /// Catalog builder for FDT 1.x DTMs, exposing its results through the AddedDeviceTypeRows,
    /// Errors and FoundDtmDeviceTypes properties after BuildCatalog returns; it is disposable
    /// because it disposes the info reader it resolved.
    /// </summary>
    internal class DtmCatalogBuilderFdt1 : BaseAspectsFdt1,
                                           IDisposable,
                                           ICatalogBuilder
    {
        /// <summary>
        /// Created once per builder with the schema path; AddDtmInfoToCatalogInternal uses it to
        /// reinstall every schema that a DTM's information XML references.
        /// </summary>
        private readonly DtmSchemaInstaller _dtmSchemaInstaller;
        private readonly string _fdtXmlSchemaPath;
        /// <summary>
        /// Works like a cursor: EnumRegisteredDtms gives the count, FirstDtmEntry and NextDtmEntry
        /// move through the entries, and GetDtmInformationXml takes no ProgID, so it reads
        /// whichever entry the cursor is on.
        /// </summary>
        private readonly IDtmInfoReader mDtmInfoReader;
        /// <summary>
        /// Exists only during BuildCatalog (created at its start, cleared in its finally); only the
        /// identification path registers device types with it, and BuildDeviceIdentification is
        /// called once after all DTMs.
        /// </summary>
        private Fdt121DeviceIdentificationBuilder _deviceIdentificationBuilder;
        /// <summary>
        /// Percentage of the current DTM in the loop; reused when per-device-type progress messages
        /// are raised for DTMs with several device types.
        /// </summary>
        private int _progress;
        /// <summary>
        /// Backing delegates for the public events below; the private Raise/Handle helpers invoke
        /// them with a null check so an event without subscribers is a no-op.
        /// </summary>
        private EventHandler<BuildProgressEventArgs> _buildProgressHandler;
        private DTMCatalogFoundDtmEventHandler _foundDtmHandler;
        private DTMCatalogFoundDtmCreatedEventHandler _foundDtmCreatedHandler;
        private DTMCatalogFoundDtmLoadedEventHandler _foundDtmLoadedHandler;
        private DTMErrorEventHandler _dtmErrorHandler;
        /// <summary>
        /// Set by Cancel and polled before each DTM, after each DTM's rows are built and before
        /// each device type, so cancellation takes effect at those points only.
        /// </summary>
        private bool _cancelBuild;
        /// <summary>
        /// Keyed by DeviceTypeID; recreated at the start of each build, so it is null before the
        /// first BuildCatalog call.
        /// </summary>
        private Dictionary<int, DTMCatalogDataset.DeviceTypeRow> _addedDeviceTypes;
        /// <summary>
        /// Recreated by each BuildCatalog call; each entry is the ProgID, a separator resource and
        /// the exception message of a DTM that failed.
        /// </summary>
        private List<string> _errors;
        /// <summary>
        /// Filled only at the end of a build that was not cancelled and did not fail; a cancelled
        /// build leaves whatever the field held before.
        /// </summary>
        private List<FoundDtmDeviceTypeInfo> _foundDtmDeviceTypes;

        /// <summary>
        /// Reads the schema path once and resolves the info reader from the container, so one
        /// builder keeps the same reader for its whole lifetime.
        /// </summary>
        internal DtmCatalogBuilderFdt1(IBaseAspects settings)
            : base(settings)
        {
            // Stored before the installer is created because the installer's constructor receives
            // it.
            _fdtXmlSchemaPath = Settings.FdtXmlSchemaPath;
            mDtmInfoReader = IocContainer.Resolve<IDtmInfoReader>(true);
            _dtmSchemaInstaller = new DtmSchemaInstaller(this, _fdtXmlSchemaPath);
        }

        public event EventHandler<BuildProgressEventArgs> BuildProgress
        {
            add => _buildProgressHandler += value;
            remove => _buildProgressHandler -= value;
        }

        public event DTMCatalogFoundDtmEventHandler FoundDtm
        {
            add => _foundDtmHandler += value;
            remove => _foundDtmHandler -= value;
        }

        public event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated
        {
            add => _foundDtmCreatedHandler += value;
            remove => _foundDtmCreatedHandler -= value;
        }

        public event DTMCatalogFoundDtmLoadedEventHandler FoundDtmLoaded
        {
            add => _foundDtmLoadedHandler += value;
            remove => _foundDtmLoadedHandler -= value;
        }

        public event DTMErrorEventHandler DtmError
        {
            add => _dtmErrorHandler += value;
            remove => _dtmErrorHandler -= value;
        }

        /// <summary>
        /// Re-enumerates on every read instead of caching, so each access asks the reader for a
        /// fresh count.
        /// </summary>
        public int InstalledDtmCount => mDtmInfoReader.EnumRegisteredDtms();

        /// <summary>
        /// Becomes true after Cancel; lets callers tell a cancelled build from a completed one
        /// after BuildCatalog returns.
        /// </summary>
        public bool IsCancelled => _cancelBuild;

        /// <summary>
        /// Null until BuildCatalog runs; afterwards holds rows from all DTMs that were committed,
        /// including those kept when a later DTM failed.
        /// </summary>
        public Dictionary<int, DTMCatalogDataset.DeviceTypeRow> AddedDeviceTypeRows => _addedDeviceTypes;
        public List<string> Errors => _errors;
        public List<FoundDtmDeviceTypeInfo> FoundDtmDeviceTypes => _foundDtmDeviceTypes;

        /// <summary>
        /// Disposes the reader only when it implements IDisposable; events and the dataset are not
        /// touched here.
        /// </summary>
        public void Dispose()
        {
            (mDtmInfoReader as IDisposable)?.Dispose();
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only raises the flag; the running build notices it at its next check, and the code after
        /// the loop then rejects the uncommitted dataset changes.
        /// </summary>
        public void Cancel()
        {
            _cancelBuild = true;
        }

        /// <summary>
        /// Processes all registered DTMs into the given dataset. progress is incremented once per
        /// DTM that reaches the cancel check, and maxProgress is the divisor for the percentage.
        /// Failures of single DTMs are logged and collected in Errors, a
        /// COMEnvironmentBrokenException is logged and rethrown, and every other exception is
        /// logged and ends the build without being rethrown.
        /// </summary>
        public void BuildCatalog(ref int progress, int maxProgress, DTMCatalogDataset dtmCatalogDataSet)
        {
            _errors = new List<string>();

            // DTMs may change the process working directory while they are loaded; this snapshot
            // is restored after every entry so later DTMs and the caller see the original
            // directory.
            var childDirectory = Directory.GetCurrentDirectory();

            try
            {
                LogEvent(LogEventTypeEnum.eLogDebug, Resources.DtmCatalogResources.LogInfoDtmCatalogBuildStarted);

                // Built per call with the same dataset and reader, so identification rows it
                // creates later land in the dataset being built.
                _deviceIdentificationBuilder =
                    new Fdt121DeviceIdentificationBuilder(this, _fdtXmlSchemaPath, dtmCatalogDataSet, mDtmInfoReader);

                // Removed again in the finally block; otherwise each later BuildCatalog call would
                // add one more subscription and forward each DTM error once more.
                mDtmInfoReader.DtmError += InformDtmError;
                // Only readers that implement the extended interface report DTM creation; the
                // event is re-raised with this builder as sender.
                if (mDtmInfoReader is IDtmInfoReader2 reader2) reader2.FoundDtmCreated += (sen, args) => _foundDtmCreatedHandler?.Invoke(this, args);

                // Find all installed DTM Information Classes
                int totalDtmCount = mDtmInfoReader.EnumRegisteredDtms();
                // Positions the cursor on the first entry; the end of each loop pass advances it,
                // so the entry always matches index.
                var entry = mDtmInfoReader.FirstDtmEntry();

                _addedDeviceTypes = new Dictionary<int, DTMCatalogDataset.DeviceTypeRow>();

                // Process all enumerated installed DTM Information Classes.
                for (var index = 0; index < totalDtmCount; index++)
                {
                    // Read before the try so both catch blocks can name the DTM in their error
                    // messages.
                    var progId = entry.ProgId;
                    var isDotNetClr2Dtm = entry.IsDotNetClr2Dtm;
                    try
                    {
                        // Breaking here skips the remaining DTMs but still runs
                        // BuildDeviceIdentification and the cancellation rollback after the loop.
                        if (IsCancelled)
                            break;

                        // Assess the progress of the catalog build process
                        progress++;
                        // Integer division truncates: index 2 with maxProgress 3 gives 200 / 3 =
                        // 66. A maxProgress of 0 throws DivideByZeroException, which the outer
                        // catch below records as an error for each DTM.
                        _progress = index * 100 / maxProgress;

                        // Informing about the newly found DTM Information Class Prog-ID
                        HandleFoundDtm(_progress, progId);
                        var foundDtmEventArgs = new FoundFdt12xDtmEventArgs(progId, isDotNetClr2Dtm);
                        // Subscribers see the ProgID and the CLR flag and decide through
                        // UseForDTMCatalogue whether the DTM is read at all.
                        RaiseFoundDtm(foundDtmEventArgs);

                        // Skip this DTM, if indicated as such
                        if (foundDtmEventArgs.UseForDTMCatalogue)
                        {
                            // +++ Read the xml block specifying the DTM's profile and its
                            //     capabilities as well as all supported protocols and associated xml block +++
                            try
                            {
                                // Filled by GetDtmInformationXml; the category decides below
                                // whether the FDT 1.3.1 module namespaces and paths are used.
                                Fdt.Dtm.DtmCategory dtmCategory = 0;
                                Ralronex.Fdt100.IDtm usedDtm = null;
                                var dtmInformationXml = mDtmInfoReader.GetDtmInformationXml(out dtmCategory, out usedDtm);
                                // Second chance to skip, now with the loaded DTM object; the using
                                // block disposes the arguments once subscribers and catalog
                                // building are done with them.
                                using (var eventArgs = new FoundFdt12xDtmLoadedEventArgs(progId, usedDtm, isDotNetClr2Dtm))
                                {
                                    RaiseFoundDtmLoaded(eventArgs);
                                    if (eventArgs.UseForDTMCatalogue)
                                    {
                                        // A Gateway category sets isDtmModule, which switches
                                        // namespaces, XPaths and icon attributes to the module
                                        // variants.
                                        var deviceTypes = AddDtmInfoToCatalog(dtmCatalogDataSet,
                                                                              dtmInformationXml,
                                                                              progId,
                                                                              dtmCategory == DtmCategory.Gateway);

                                        // Leaving here skips AcceptChanges, so this DTM's rows
                                        // stay uncommitted and are removed by the RejectChanges in
                                        // the cancellation branch after the loop.
                                        if (IsCancelled)
                                            break;

                                        foreach (var deviceTypeRow in deviceTypes)
                                        {
                                            // Dictionary.Add throws ArgumentException when a
                                            // DeviceTypeID is already present; the catch below
                                            // then records the DTM as failed and rejects its rows.
                                            AddedDeviceTypeRows.Add(deviceTypeRow.DeviceTypeID, deviceTypeRow);
                                        }

                                        // Committing per DTM makes a later RejectChanges undo only
                                        // the rows of the DTM that failed, not those of earlier
                                        // DTMs.
                                        dtmCatalogDataSet.AcceptChanges();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Failures while reading or converting one DTM are logged as
                                // fatal, recorded in Errors and rolled back, and the loop
                                // continues with the next entry.
                                var error = progId + Resources.FrameProjectResources.FrameProjectColon + ex.Message;
                                LogEvent(LogEventTypeEnum.eLogFatal, error, new object[]
                                {
                                    ex
                                });
                                _errors.Add(error);
                                // Reverts every change since the last AcceptChanges, i.e. all rows
                                // this DTM added so far.
                                dtmCatalogDataSet.RejectChanges();
                            }
                        }

                    }
                    catch (Exception ex)
                    {
                        // Catches failures outside the inner block, such as progress or event
                        // handlers throwing; no rollback happens here because that code adds no
                        // rows.
                        var error = progId + Resources.FrameProjectResources.FrameProjectColon + ex.Message;
                        LogEvent(LogEventTypeEnum.eLogFatal, error, new object[]
                        {
                            ex
                        });
                        _errors.Add(error);
                    }

                    // Move on to the next DTM Information Class registered with OEM FDT container
                    if (index < totalDtmCount - 1)
                        entry = mDtmInfoReader.NextDtmEntry();

                    // reset working directory
                    if (!string.Equals(childDirectory, Directory.GetCurrentDirectory()))
                    {
                        // The warning only records that a DTM changed the directory; the next line
                        // restores it before the next DTM is processed.
                        LogEvent(LogEventTypeEnum.eLogWarn, Resources.DtmCatalogResources.LogWarningDtmHasChangedWorkingDirectory);
                        Directory.SetCurrentDirectory(childDirectory);
                    }
                }

                // Runs after the loop even when it ended through cancellation, turning the device
                // types registered during the loop into identification rows.
                _deviceIdentificationBuilder.BuildDeviceIdentification();

                // Update DTM Catalog modification flag from registry
                var dtmModificationflag =
                    dtmCatalogDataSet.DTMModificationFlag.FirstOrDefault(dtmModFlag => dtmModFlag.FdtMajorVersion == 1);
                // Only one flag row per FDT major version is kept; the row for version 1 is
                // created on the first build and updated on later ones.
                if (dtmModificationflag == null)
                {
                    dtmModificationflag = dtmCatalogDataSet.DTMModificationFlag.NewDTMModificationFlagRow();
                    dtmModificationflag.FdtMajorVersion = 1;
                    dtmCatalogDataSet.DTMModificationFlag.AddDTMModificationFlagRow(dtmModificationflag);
                }
                // Stores the tag reported by RegistryReader so the catalog records which state of
                // the installed DTMs it was built from.
                dtmModificationflag.LastUpdateTag = new RegistryReader().ReadDtmModificationFlag();

                // Rejects everything since the last AcceptChanges: the flag update, the
                // identification rows and any rows of a DTM interrupted by the cancel; DTMs
                // committed earlier remain in the dataset.
                if (IsCancelled)
                {
                    LogEvent(LogEventTypeEnum.eLogDebug, Resources.DtmCatalogResources.LogInfoDtmCatalogBuildFinished);
                    dtmCatalogDataSet.RejectChanges();
                    return;
                }

                // If it all went well we can commit the changes to the dataset
                _foundDtmDeviceTypes = new List<FoundDtmDeviceTypeInfo>();
                // Taken once so the loop below can pair the i-th info with the i-th row; the loop
                // runs over the info count and indexes the row array with the same index.
                var addedDeviceTypeRows = AddedDeviceTypeRows.Values.ToArray();
                var deviceTypeInfos = IocContainer.Resolve<IDtmCatalogData>(true).CreateDeviceTypeInfos(addedDeviceTypeRows);
                for (var index = 0; index < deviceTypeInfos.Length; index++)
                {
                    var newFoundType = new FoundDtmDeviceTypeInfo(addedDeviceTypeRows[index].DeviceTypeID, deviceTypeInfos[index]);
                    FoundDtmDeviceTypes.Add(newFoundType);
                }

                // Commits the modification flag, the identification rows and anything else added
                // after the last per-DTM commit.
                dtmCatalogDataSet.AcceptChanges();

                // Optional XML dump of the finished dataset, controlled by settings.
                SaveDtmCatalogAsTestHelper(dtmCatalogDataSet);

                LogEvent(LogEventTypeEnum.eLogDebug, Resources.DtmCatalogResources.LogInfoDtmCatalogBuildFinished);
            }
            catch (COMEnvironmentBrokenException exception)
            {
                LogEvent(LogEventTypeEnum.eLogException, exception.Message);
                // The only exception type this method rethrows explicitly; the caller receives it
                // after it has been logged.
                throw;
            }
            catch (ThreadAbortException)
            {
                // do nothing
            }
            catch (Exception ex)
            {
                // Any other failure ends the build with a fatal log entry only; it is not added to
                // Errors and the dataset keeps whatever was committed.
                var exceptionMessage = Resources.DtmCatalogResources.LogExceptionDtmCatalogBuildFailed + Environment.NewLine + ex.Message;
                LogEvent(LogEventTypeEnum.eLogFatal, exceptionMessage);
            }
            finally
            {
                // Runs on every exit path, including the cancellation return, so the reader
                // subscription and the identification builder never outlive one build.
                mDtmInfoReader.DtmError -= InformDtmError;
                _deviceIdentificationBuilder = null;
            }
        }

        /// <summary>
        /// Finds a DTM vendor by name ignoring case with invariant culture, or adds it; "Vendor"
        /// and "VENDOR" share one row whose Name keeps the spelling seen first. The table is
        /// scanned linearly on each call.
        /// </summary>
        private static DTMCatalogDataset.DTMVendorRow RetrieveDtmVendorRow(DTMCatalogDataset dtmCatalogDataSet, string strVendor)
        {
            var dtmVendorName = strVendor;
            var dtmVendorDataTable = dtmCatalogDataSet.DTMVendor;
            var dtmVendorRow = dtmVendorDataTable.FirstOrDefault(
                                                                 dtmVendor =>
                                                                     string.Compare(dtmVendor.Name, dtmVendorName,
                                                                                    StringComparison.InvariantCultureIgnoreCase) == 0);
            if (dtmVendorRow == null)
            {
                dtmVendorRow = dtmVendorDataTable.NewDTMVendorRow();
                dtmVendorRow.Name = dtmVendorName;
                dtmVendorDataTable.AddDTMVendorRow(dtmVendorRow);
            }
            return dtmVendorRow;
        }

        /// <summary>
        /// Same lookup-or-add as for DTM vendors, but on the separate DeviceVendor table used for
        /// device types.
        /// </summary>
        private static DTMCatalogDataset.DeviceVendorRow RetrieveDeviceVendorRow(DTMCatalogDataset dtmCatalogDataSet, string strVendor)
        {
            var deviceVendorName = strVendor;
            var deviceVendorDataTable = dtmCatalogDataSet.DeviceVendor;
            var deviceVendorRow =
                deviceVendorDataTable.FirstOrDefault(
                                                     deviceVendor =>
                                                         string.Compare(deviceVendor.Name, deviceVendorName,
                                                                        StringComparison.InvariantCultureIgnoreCase) == 0);
            if (deviceVendorRow == null)
            {
                deviceVendorRow = deviceVendorDataTable.NewDeviceVendorRow();
                deviceVendorRow.Name = deviceVendorName;
                deviceVendorDataTable.AddDeviceVendorRow(deviceVendorRow);
            }
            return deviceVendorRow;
        }

        /// <summary>
        /// DTM types are keyed by the enum name string, so each category value maps to exactly one
        /// row created on first use.
        /// </summary>
        private static DTMCatalogDataset.DTMTypeRow RetrieveDTMTypeRow(DTMCatalogDataset dtmCatalogDataSet, DtmCategory dtmCategory)
        {
            var categoryString = dtmCategory.ToString();
            var dtmTypeRow = dtmCatalogDataSet.DTMType.FindByType(categoryString);
            return dtmTypeRow ?? dtmCatalogDataSet.DTMType.AddDTMTypeRow(categoryString);
        }

        /// <summary>
        /// Looks a format up by FormatID; the description is stored only when the row is created,
        /// so later descriptions for the same ID are ignored.
        /// </summary>
        private static DTMCatalogDataset.DataSetFormatRow RetrieveDataSetFormatRow(DTMCatalogDataset dtmCatalogDataSet, Guid formatID, string description)
        {
            var dataSetFormatRow = dtmCatalogDataSet.DataSetFormat.FindByFormatID(formatID);
            if (dataSetFormatRow == null)
            {
                dataSetFormatRow = dtmCatalogDataSet.DataSetFormat.NewDataSetFormatRow();
                dataSetFormatRow.FormatID = formatID;
                dataSetFormatRow.Description = description;
                dtmCatalogDataSet.DataSetFormat.AddDataSetFormatRow(dataSetFormatRow);
            }

            return dataSetFormatRow;
        }

        /// <summary>
        /// Looks a protocol up by its GUID; as with formats, the name given on first creation wins.
        /// </summary>
        private static DTMCatalogDataset.ProtocolRow RetrieveProtocolRow(DTMCatalogDataset dtmCatalogDataSet, Guid protocolID, string name)
        {
            var protocolRow = dtmCatalogDataSet.Protocol.FindByProtocolID(protocolID);
            if (protocolRow == null)
            {
                protocolRow = dtmCatalogDataSet.Protocol.NewProtocolRow();
                protocolRow.Name = name;
                protocolRow.ProtocolID = protocolID;
                dtmCatalogDataSet.Protocol.AddProtocolRow(protocolRow);
            }
            return protocolRow;
        }

        /// <summary>
        /// The caller passes the DTM's model name here, not its ProgID, and fills FDTXML, vendor,
        /// ProgID, version and date after the row is added.
        /// </summary>
        private static DTMCatalogDataset.DTMInfoRow AddDtmInfoRow(DTMCatalogDataset dtmCatalogDataSet, string dtmProgID)
        {
            var dtmInfoRow = dtmCatalogDataSet.DTMInfo.NewDTMInfoRow();
            dtmInfoRow.Name = dtmProgID;
            dtmInfoRow.FDTXML = string.Empty;
            dtmCatalogDataSet.DTMInfo.AddDTMInfoRow(dtmInfoRow);
            return dtmInfoRow;
        }

        /// <summary>
        /// A missing classification attribute gives DTMClsUnknown; a present one is parsed ignoring
        /// case, and a value that is no enum name makes Enum.Parse throw, which fails the whole
        /// DTM.
        /// </summary>
        private static void AddDeviceClassificationRow(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow newDeviceTypeRow,
                                                       XmlElement xmlDeviceTypeElem)
        {
            var classification = DTMClassification.DTMClsUnknown;
            var xmlAttrClassification = xmlDeviceTypeElem.GetAttributeNode(Names.DeviceClassification);
            if (xmlAttrClassification != null)
            {
                classification = (DTMClassification) Enum.Parse(typeof (DTMClassification), xmlAttrClassification.Value, true);
            }

            var classificationId = EnumConverter.ConvertDtmClassificationtoClassificationId(classification);
            // The purpose of trying to use classificationId instead of classification is that the login screen can use the classificationId (for image resources) instead of the classification (for text)
            dtmCatalogDataSet.DeviceClassification.AddDeviceClassificationRow(classificationId.HasValue ? classificationId.ToString() : classification.ToString(), null, newDeviceTypeRow);
        }

        /// <summary>
        /// Sets both the relation and the ProtocolID column so the link row is complete before it
        /// is added.
        /// </summary>
        private static void AddSupportedProtocol(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow newDeviceTypeRow,
                                                 DTMCatalogDataset.ProtocolRow protocolRow)
        {
            var supportedProtocolRow = dtmCatalogDataSet.SupportedProtocols.NewSupportedProtocolsRow();
            supportedProtocolRow.ProtocolRow = protocolRow;
            supportedProtocolRow.ProtocolID = protocolRow.ProtocolID;
            supportedProtocolRow.DeviceTypeRow = newDeviceTypeRow;
            dtmCatalogDataSet.SupportedProtocols.AddSupportedProtocolsRow(supportedProtocolRow);
        }

        /// <summary>
        /// Same as AddSupportedProtocol, but fills the RequiredProtocols table that identification
        /// rows are later built from.
        /// </summary>
        private static void AddRequiredProtocol(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow newDeviceTypeRow,
                                                DTMCatalogDataset.ProtocolRow protocolRow)
        {
            var requiredProtocolsRow = dtmCatalogDataSet.RequiredProtocols.NewRequiredProtocolsRow();
            requiredProtocolsRow.ProtocolRow = protocolRow;
            requiredProtocolsRow.ProtocolID = protocolRow.ProtocolID;
            requiredProtocolsRow.DeviceTypeRow = newDeviceTypeRow;
            dtmCatalogDataSet.RequiredProtocols.AddRequiredProtocolsRow(requiredProtocolsRow);
        }

        /// <summary>
        /// Derives the DTM category from the device-type XML, stores it as both row link and string
        /// and returns it for the identification builder.
        /// </summary>
        private DtmCategory RetrieveDtmTypeOfDeviceTypeElement(
            DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode xmlElemDeviceType,
            string progId)
        {
            var category = XmlFunctions.GetDtmType(progId, xmlElemDeviceType.OuterXml, this);
            var dtmTypeRow = RetrieveDTMTypeRow(dtmCatalogDataSet, category);

            deviceTypeRow.DTMTypeRow = dtmTypeRow;
            deviceTypeRow.DTMType = category.ToString();
            return category;
        }

        /// <summary>
        /// Builds identification rows for a device type from its manufacturer ident number, family
        /// number and family attributes. It must run after the required protocol rows exist,
        /// because it creates one row per required protocol. Example: manufacturer "26" and family
        /// number "10" with a PROFIBUS DP-V1 requirement give the FDTXmlType "M_26_0A". Missing
        /// attributes leave their parts empty, so a device type with neither gives "M__".
        /// </summary>
        private static void AddDeviceIdentificationInfo(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow deviceTypeRow,
                                                        XmlElement xmlElemDeviceType)
        {
            var manufacturer = string.Empty;
            var modelName = string.Empty;
            var subDeviceType = string.Empty;

            var xmlAttrManufacturer = xmlElemDeviceType.GetAttributeNode(Names.ManufacturerIdentnumber);
            var xmlAttrDeviceFamily = xmlElemDeviceType.GetAttributeNode(Names.DeviceFamily);
            var xmlAttrDeviceFamilyNumber = xmlElemDeviceType.GetAttributeNode(Names.DeviceFamilyNumber);

            if (xmlAttrManufacturer != null)
            {
                manufacturer = xmlAttrManufacturer.Value;
            }

            if (xmlAttrDeviceFamilyNumber != null)
            {
                var deviceFamilyValue = xmlAttrDeviceFamilyNumber.Value;
                // Reads the required protocols linked through the dataset relation, so only rows
                // added by AddDeviceIryTypeInfo for this device type count.
                var protocolRows = deviceTypeRow.GetRequiredProtocolsRows();
                if (protocolRows != null)
                {
                    foreach (var requiredProtocolsRow in protocolRows)
                    {
                        var protocolID = requiredProtocolsRow.ProtocolID;

                        // The family number is reformatted only when the device requires a
                        // PROFIBUS DP-V0 or DP-V1 protocol. Example: "10" becomes "0A". A
                        // non-numeric value is lowercased instead. With several PROFIBUS
                        // protocols, the conversion is applied only once.
                        if (protocolID.CompareTo(FdtCategories.ProfibusDpv0) == 0 ||
                            protocolID.CompareTo(FdtCategories.ProfibusDpv1) == 0)
                        {
                            int deviceFamilyNumber;
                            bool isValid = int.TryParse(deviceFamilyValue, out deviceFamilyNumber);
                            if (isValid)
                            {
                                // X2 pads to at least two hex digits: 5 becomes "05" and 300
                                // becomes "12C".
                                deviceFamilyValue = deviceFamilyNumber.ToString("X2", CultureInfo.InvariantCulture);
                            }
                            else
                            {
                                deviceFamilyValue = deviceFamilyValue?.ToLower(CultureInfo.InvariantCulture);
                            }
                            // Stops at the first PROFIBUS protocol, so the value is converted at
                            // most once even if both DP-V0 and DP-V1 are required.
                            break;
                        }
                    }
                }
                modelName = deviceFamilyValue;
            }

            var xmlIdenNumberType = "M_{0}_{1}";
            // The same type string is used for every identification row of this device type,
            // whatever the protocol.
            xmlIdenNumberType = string.Format(xmlIdenNumberType, manufacturer, modelName);

            if (xmlAttrDeviceFamily != null)
            {
                subDeviceType = xmlAttrDeviceFamily.Value;
            }

            // Without required protocols one row with an empty ProtocolID is still added, so each
            // device type has at least one identification row.
            if (deviceTypeRow.GetRequiredProtocolsRows().Length == 0)
            {
                // At least insert FDTXML which will be queried for further details later on
                var dummyDeviceIdentificationRow = dtmCatalogDataSet.DeviceIdentification.NewDeviceIdentificationRow();
                dummyDeviceIdentificationRow.FDTXML = string.Empty;
                dummyDeviceIdentificationRow.FDTXmlType = xmlIdenNumberType;
                dummyDeviceIdentificationRow.ProtocolID = Guid.Empty;
                dummyDeviceIdentificationRow.DeviceTypeRow = deviceTypeRow;
                dummyDeviceIdentificationRow.SubDeviceType = subDeviceType;
                dtmCatalogDataSet.DeviceIdentification.AddDeviceIdentificationRow(dummyDeviceIdentificationRow);
            }
            else
            {
                // With two required protocols this adds two rows sharing type string and sub
                // device type but with different ProtocolIDs.
                foreach (var requiredProtocolsRow in deviceTypeRow.GetRequiredProtocolsRows())
                {
                    var deviceIdentificationRow = dtmCatalogDataSet.DeviceIdentification.NewDeviceIdentificationRow();
                    deviceIdentificationRow.FDTXML = string.Empty;
                    deviceIdentificationRow.FDTXmlType = xmlIdenNumberType;
                    deviceIdentificationRow.ProtocolID = requiredProtocolsRow.ProtocolID;
                    deviceIdentificationRow.DeviceTypeRow = deviceTypeRow;
                    deviceIdentificationRow.SubDeviceType = subDeviceType;
                    dtmCatalogDataSet.DeviceIdentification.AddDeviceIdentificationRow(deviceIdentificationRow);
                }
            }
        }

        private void AddDeviceTypeIcon(DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode xmlElemDeviceType, XmlNamespaceManager xmlNsMgr,
                                       bool dataNamespace)
        {
            const string serverImageName = "SmallButtonImage";
            deviceTypeRow.DeviceIcon = string.Empty;
            var xmlElemImageNodes = xmlElemDeviceType.SelectNodes(dataNamespace ? Names.Fdt2DeviceIdentImage : Names.DeviceIdentImage, xmlNsMgr);
            if (xmlElemImageNodes == null || xmlElemImageNodes.Count == 0)
                return;
            foreach (var xmlElemImageNode in xmlElemImageNodes)
            {
                var xmlNodeAttributes = ((XmlNode) xmlElemImageNode).Attributes;
                if (xmlNodeAttributes != null)
                {
                    var imageNameAttribute = xmlNodeAttributes[Names.Name];
                    // An image with another name is skipped; one without a Name attribute is
                    // treated like the SmallButtonImage.
                    if (imageNameAttribute != null && imageNameAttribute.Value != serverImageName)
                        continue;
                }
                var iconAttribute = xmlNodeAttributes[dataNamespace ? Names.Fdt2Path : Names.Href];
                if (iconAttribute != null)
                {
                    var iconPath = iconAttribute.Value;
                    // Only values with a colon and no file scheme are turned into file URIs; a
                    // value such as "icons/dev.bmp" is left as is.
                    if (iconPath.Contains(":") && !iconPath.Contains("file://"))
                    {
                        iconPath = "file://" + iconPath;
                        while (iconPath.Contains("\\"))
                        {
                            // Replace changes every backslash at once, so the loop condition is
                            // false after the first pass.
                            iconPath = iconPath.Replace("\\", "/");
                        }
                    }

                    try
                    {
                        // A relative value like "icons/dev.bmp" cannot form an absolute Uri and
                        // throws UriFormatException, handled below.
                        iconPath = new Uri(iconPath).LocalPath;
                    }
                    catch (UriFormatException)
                    {
                        var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.UriFormatExceptionDeviceIcon,iconAttribute.Value);
                        LogEvent(LogEventTypeEnum.eLogException, errorMessage);
                        // On a malformed URI the raw attribute value is stored instead, so the
                        // device type still gets an icon entry.
                        iconPath = iconAttribute.Value;
                    }
                    deviceTypeRow.DeviceIcon = iconPath;
                    return;
                }
            }
        }

        /// <summary>
        /// Turns each protocol in the device type's protocol features into protocol link rows. The
        /// CommunicationCategory GUID is required, and a missing one throws; a malformed one makes
        /// the Guid constructor throw. The DTM type must already be set, because an INVALID type
        /// gets only a supported entry. Otherwise each support level routes the protocol to the
        /// supported or the required table.
        /// </summary>
        private void AddDeviceIryTypeInfo(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode xmlElemDeviceType, XmlNamespaceManager xmlNsMgr)
        {
            var xmlElemProtocolFeatures = xmlElemDeviceType.SelectSingleNode(Names.DeviceProtocolFeatures, xmlNsMgr);
            if (xmlElemProtocolFeatures == null)
                return;

            var supportedProtocols = xmlElemProtocolFeatures.SelectNodes(Names.SupportedProtocolNames, xmlNsMgr);
            if (supportedProtocols == null || supportedProtocols.Count == 0)
                return;
            foreach (var supportedProtocol1 in supportedProtocols)
            {
                if (supportedProtocol1 is XmlElement supportedProtocol)
                {
                    var attribute1 = supportedProtocol.GetAttributeNode(Names.CommunicationCategory);
                    if (attribute1 == null)
                    {
                        var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.SupportedProtocolNames);
                        throw new RuntimeFrameException(this, errorMessage);
                    }

                    var busCategoryId = new Guid(attribute1.Value);
                    var humanReadableName = HumanReadableNameResolver.GetWellKnownNameForBusCategory(busCategoryId.ToString());
                    // When the resolver yields the GUID string itself, the localized attribute is
                    // used, and an empty localized value falls back to the GUID string again.
                    if (humanReadableName == busCategoryId.ToString())
                    {
                        var localizedAttribute = supportedProtocol.GetAttributeNode(Names.LocalizedCommCategory);
                        if (localizedAttribute != null)
                            humanReadableName = localizedAttribute.Value;
                        if (humanReadableName.Length == 0)
                            humanReadableName = busCategoryId.ToString();
                    }

                    var protocolRow = RetrieveProtocolRow(dtmCatalogDataSet, busCategoryId, humanReadableName);
                    // Reads the DTMTypeRow set by RetrieveDtmTypeOfDeviceTypeElement; this method
                    // must run after it.
                    var strTemp = deviceTypeRow.DTMTypeRow.Type;
                    if (strTemp == DtmCategory.INVALID.ToString())
                    {
                        // Create an empty supported protocol entry.
                        AddSupportedProtocol(dtmCatalogDataSet, deviceTypeRow, protocolRow);
                    }
                    else
                    {
                        // Records whether any support level produced a row; a DTM-required level
                        // or an unknown level leaves it false.
                        var mIsRuntimeRequiredInfoSet = false;
                        var supportLevels = supportedProtocol.SelectNodes(Names.SupportedProtocolInfos, xmlNsMgr);
                        if (supportLevels != null && supportLevels.Count > 0)
                        {
                            foreach (var xmlElemProtocolItem in supportLevels)
                            {
                                if (xmlElemProtocolItem is XmlElement xmlElemSupProtocol)
                                {
                                    var xmlAttrSupportlevel = xmlElemSupProtocol.GetAttributeNode(Names.SupportLevel);
                                    if (xmlAttrSupportlevel == null)
                                    {
                                        var strCustomEx = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.SupportedProtocolInfo);
                                        throw new RuntimeFrameException(this, strCustomEx);
                                    }

                                    var strSuppLevel = xmlAttrSupportlevel.Value;
                                    switch (strSuppLevel)
                                    {
                                        case ProtocolSupportLevels.eSupportedProtocol:
                                            AddSupportedProtocol(dtmCatalogDataSet, deviceTypeRow, protocolRow);
                                            mIsRuntimeRequiredInfoSet = true;
                                            break;

                                        case ProtocolSupportLevels.eRuntimeRequiredProtocol:
                                            AddRequiredProtocol(dtmCatalogDataSet, deviceTypeRow, protocolRow);
                                            mIsRuntimeRequiredInfoSet = true;
                                            break;

                                        case ProtocolSupportLevels.eDTMRequiredProtocol:
                                            // DTM-required protocols add nothing here; if no other
                                            // level is present, the fallback below still registers
                                            // the protocol as required.
                                            break;
                                    }
                                }
                            }
                        }

                        // Without a support level the protocol is registered as required.
                        // Maintained for runtime behavior.
                        if (!mIsRuntimeRequiredInfoSet)
                        {
                            AddRequiredProtocol(dtmCatalogDataSet, deviceTypeRow, protocolRow);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Runs both data-set steps in order: the device type's own format, then its list of
        /// supported formats.
        /// </summary>
        private void AddDataSetFormatInfo(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode xmlElemDeviceType,
                                          XmlNamespaceManager xmlNsMgr)
        {
            AddDataSetFormatInfoOfDevice(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);
            AddDataFormatsOfDevice(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);
        }

        /// <summary>
        /// The device type's single data-set format is optional, but when present its FormatId is
        /// required and its description optional; the shared format row is linked to the device
        /// type.
        /// </summary>
        private void AddDataSetFormatInfoOfDevice(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow deviceTypeRow,
                                                  XmlNode xmlElemDeviceType, XmlNamespaceManager xmlNsMgr)
        {
            var xmlDataSetFormat = xmlElemDeviceType.SelectSingleNode(Names.DataSetFormat, xmlNsMgr);
            if (xmlDataSetFormat == null)
                return;

            var attrFmtId = xmlDataSetFormat.Attributes[Names.FormatId];
            if (attrFmtId == null)
            {
                var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.DataSetFormat);
                throw new RuntimeFrameException(this, errorMessage);
            }
            var fmtId = new Guid(attrFmtId.Value);
            var attrDesc = xmlDataSetFormat.Attributes[Names.Description];
            var strDesc = attrDesc != null ? attrDesc.Value : string.Empty;
            var dataSetFormatRow = RetrieveDataSetFormatRow(dtmCatalogDataSet, fmtId, strDesc);
            deviceTypeRow.DataSetFormatRow = dataSetFormatRow;
        }

        /// <summary>
        /// Adds one link row per supported data set. FormatId is required, and a missing
        /// SupportLevel is stored as the eRequiredProtocol constant. Two entries with the same
        /// FormatID share one format row but get two link rows.
        /// </summary>
        private void AddDataFormatsOfDevice(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow deviceTypeRow,
                                            XmlNode xmlElemDeviceType, XmlNamespaceManager xmlNsMgr)
        {
            var xmlCollSupportedDts = xmlElemDeviceType.SelectNodes(Names.DataSupportedDataSets, xmlNsMgr);
            if (xmlCollSupportedDts == null || xmlCollSupportedDts.Count == 0)
                return;
            foreach (XmlNode xmlElemSupportedDs in xmlCollSupportedDts)
            {
                var attrFmtId1 = xmlElemSupportedDs.Attributes[Names.FormatId];
                if (attrFmtId1 == null)
                {
                    var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.SupportedDataSetFormat);
                    throw new RuntimeFrameException(this, errorMessage);
                }
                var fmtId1 = new Guid(attrFmtId1.Value);
                var attrDesc1 = xmlElemSupportedDs.Attributes[Names.Description];
                var strDesc1 = attrDesc1 != null ? attrDesc1.Value : string.Empty;
                var dataSetFormatRow = RetrieveDataSetFormatRow(dtmCatalogDataSet, fmtId1, strDesc1);
                var attrSupportLevel = xmlElemSupportedDs.Attributes[Names.SupportLevel];
                var strSuppLevel1 = attrSupportLevel != null ? attrSupportLevel.Value : ProtocolSupportLevels.eRequiredProtocol;
                var supportedDataSetFormatsRow = dtmCatalogDataSet.SupportedDataSetFormats.NewSupportedDataSetFormatsRow();
                supportedDataSetFormatsRow.DataSetFormatRow = dataSetFormatRow;
                supportedDataSetFormatsRow.DeviceTypeRow = deviceTypeRow;
                supportedDataSetFormatsRow.FormatID = fmtId1;
                supportedDataSetFormatsRow.SupportLevel = strSuppLevel1;
                dtmCatalogDataSet.SupportedDataSetFormats.AddSupportedDataSetFormatsRow(supportedDataSetFormatsRow);
            }
        }

        /// <summary>
        /// An empty XML string throws before the try, so that ArgumentException reaches
        /// BuildCatalog unwrapped; failures in validation or conversion are wrapped by
        /// GetCausalException with a catalog-specific message.
        /// </summary>
        private DTMCatalogDataset.DeviceTypeRow[] AddDtmInfoToCatalog(DTMCatalogDataset dtmCatalogDataSet, string dtmInformationXml, string dtmProgID, bool isDtmModule)
        {
            if (string.IsNullOrEmpty(dtmInformationXml))
                throw new ArgumentException(Resources.DtmCatalogResources.RuntimeFrameExceptionEmptyDtmInformationFromDtm);

            try
            {
                var validator = IocContainer.Resolve<IFdt1Validator>(true);
                // The validator returns both the parsed document and the namespace manager that
                // all following XPath queries use.
                var xmlDoc = validator.ValidateXmlDataDocument(dtmInformationXml,
                                                               out XmlNamespaceManager xmlNsMgr);
                return AddDtmInfoToCatalogInternal(dtmCatalogDataSet, xmlDoc, xmlNsMgr, dtmProgID, isDtmModule);
            }
            catch (Exception exception)
            {
                throw RuntimeFrameException.GetCausalException(this, Resources.DtmCatalogResources.RuntimeFrameExpectionAddDtmInfoToCatalogFailed, exception);
            }
        }

        /// <summary>
        /// Registers the namespaces the XPath names rely on, locates the DTM information element,
        /// and reinstalls every schema that the DTM info element lists as child nodes before the
        /// rows are built.
        /// </summary>
        private DTMCatalogDataset.DeviceTypeRow[] AddDtmInfoToCatalogInternal(DTMCatalogDataset dtmCatalogDataSet, XmlNode xmlDoc,
                                                                              XmlNamespaceManager xmlNsMgr, string dtmProgID, bool isDtmModule)
        {
            // Add FDT 1.2 specific namespaces
            xmlNsMgr.AddNamespace(FdtTags.NamespaceFdt1, "http://www.fdt-jip.org/dtmDescription/1.2");
            xmlNsMgr.AddNamespace(FdtTags.NamespaceFdt2, "http://www.fdt-jip.org/DTMDescription_V1_3");
            // Module DTMs get two additional namespaces, needed for the Fdt13 XPaths chosen below.
            if (isDtmModule)
            {
                // Add FDT 1.3.1 Technology DTM specific namespaces 
                xmlNsMgr.AddNamespace(FdtTags.NamespaceFdt13, "http://www.fdt-jip.org/schema/FDT1_3_1");
                xmlNsMgr.AddNamespace(FdtTags.NamespaceFdt3, "http://www.fdt-jip.org/Datacontainers_V1_0");
            }

            var dtmInformationXPath = isDtmModule ? Names.Fdt13DtmInformation : Names.DtmInformation;
            var xmlDTMInfo = xmlDoc.SelectSingleNode(dtmInformationXPath, xmlNsMgr);

            // Without the information element nothing can be cataloged, so the DTM fails with a
            // tag-not-found message.
            if (xmlDTMInfo == null)
            {
                var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, dtmInformationXPath);
                throw new RuntimeFrameException(this, errorMessage);
            }

            var dtmInfoXPath = isDtmModule ? Names.Fdt13DtmInfo : Names.FdtDtmInfo;
            var xmlElemDTMInfo = xmlDTMInfo.SelectSingleNode(dtmInfoXPath, xmlNsMgr);

            if (xmlElemDTMInfo != null)
            {
                // Reinstall the schemas referenced by the DTM
                foreach (XmlNode xmlSchemaNode in xmlElemDTMInfo.ChildNodes)
                {
                    // Comment nodes are skipped; every other child must carry a schema name and a
                    // path attribute.
                    if (xmlSchemaNode == null || xmlSchemaNode is XmlComment)
                        continue;

                    var schemaAttributes = xmlSchemaNode.Attributes;
                    var schemaName = schemaAttributes[Names.SchemaName].Value;
                    var schemaPath = schemaAttributes[Names.Fdt2Path].Value;
                    try
                    {
                        var schemaUri = new Uri(schemaPath);
                        // The path attribute is a URI; its LocalPath is what the installer
                        // receives.
                        _dtmSchemaInstaller.ReinstallSchemas(schemaName, schemaUri.LocalPath, false);
                    }
                    catch (UriFormatException)
                    {
                        var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.UriFormatExceptionSchemaPath, dtmProgID, schemaPath);
                        LogEvent(LogEventTypeEnum.eLogException, errorMessage);
                        // A bad schema URI is logged and then fails the whole DTM, so none of its
                        // device types is added.
                        throw new RuntimeFrameException(this, errorMessage);
                    }
                }
            }

            return AddDtmInfoRowsToCatalog(dtmCatalogDataSet, xmlDTMInfo, dtmProgID, xmlNsMgr, isDtmModule);
        }

        /// <summary>
        /// Creates one DTMInfo row for the DTM, then one device type row per device-type element,
        /// and returns the new device type rows. A missing manufacturer becomes the ValueUnknown
        /// constant; an empty one is logged but still used as vendor name. With three device types
        /// the progress texts are "ProgID 1/3", "ProgID 2/3" and "ProgID 3/3".
        /// </summary>
        private DTMCatalogDataset.DeviceTypeRow[] AddDtmInfoRowsToCatalog(DTMCatalogDataset dtmCatalogDataSet, XmlNode xmlDTMInfo, string dtmProgID,
                                                                          XmlNamespaceManager xmlNsMgr, bool isDtmModule)
        {
            var xmlElemDTMInfo = (XmlElement) xmlDTMInfo.SelectSingleNode(Names.DtmInfo, xmlNsMgr);

            if (xmlElemDTMInfo == null)
            {
                var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.DtmInfo);
                throw new RuntimeFrameException(this, errorMessage);
            }

            var attrDTMManufacturer = xmlElemDTMInfo.GetAttributeNode(Names.Manufacturer);
            var strVendor = attrDTMManufacturer != null ? attrDTMManufacturer.Value : Names.ValueUnknown;
            strVendor = strVendor.Trim();
            if (string.IsNullOrEmpty(strVendor))
            {
                LogEvent(LogEventTypeEnum.eLogException,
                         Resources.DtmCatalogResources.LogErrorAttributeVendorOfDtmInfoIsEmpty);
            }

            var dtmVendorRow = RetrieveDtmVendorRow(dtmCatalogDataSet, strVendor);

            var attrDtmModel = xmlElemDTMInfo.GetAttributeNode(Names.ModelName);
            // The DTM info row is named after the DTM's model name; the ProgID goes into its
            // separate ProgID column below.
            var newDtmInfoRow = AddDtmInfoRow(dtmCatalogDataSet, attrDtmModel.Value);

            // Keeps the inner XML of the whole information element, not only the DTM info element.
            newDtmInfoRow.FDTXML = xmlDTMInfo.InnerXml;
            newDtmInfoRow.Vendor = dtmVendorRow.Name;
            newDtmInfoRow.DTMVendorRow = dtmVendorRow;

            // Stores the version-independent form of the ProgID.
            newDtmInfoRow.ProgID = ProgIdHelper.GetVersionIndependentProgId(dtmProgID);
            var attrDtmVersion = xmlElemDTMInfo.GetAttributeNode(Names.VersionNumber);
            newDtmInfoRow.Version = attrDtmVersion != null ? attrDtmVersion.Value : string.Empty;
            var attrDtmDate = xmlElemDTMInfo.GetAttributeNode(Names.DateOfIssue);
            newDtmInfoRow.Date = attrDtmDate != null ? attrDtmDate.Value : string.Empty;

            var xmlElemDeviceTypes = xmlDTMInfo.SelectNodes(isDtmModule ? Names.Fdt13DeviceType : Names.DeviceType, xmlNsMgr);

            // A DTM without device types is only logged; its DTM info row remains and an empty
            // array is returned.
            if (xmlElemDeviceTypes == null || xmlElemDeviceTypes.Count == 0)
            {
                LogEvent(LogEventTypeEnum.eLogDebug,
                         Resources.DtmCatalogResources.LogInfoNoDeviceTypesFound);
                LogEvent(LogEventTypeEnum.eLogDebug, xmlDTMInfo.OuterXml);
            }

            var newDeviceTypes = new List<DTMCatalogDataset.DeviceTypeRow>();

            if (xmlElemDeviceTypes != null && xmlElemDeviceTypes.Count > 0)
            {
                var multipleDeviceTypes = xmlElemDeviceTypes.Count > 1;
                var currentDeviceType = 1;
                foreach (XmlNode xmlElemDeviceType in xmlElemDeviceTypes)
                {
                    // A cancel between device types returns the rows built so far; the caller then
                    // breaks before adding them to the dictionary.
                    if (IsCancelled)
                        break;
                    if (multipleDeviceTypes)
                    {
                        var strDeviceTypeCount = $"{dtmProgID} {currentDeviceType++}/{xmlElemDeviceTypes.Count}";
                        HandleFoundDtm(_progress, strDeviceTypeCount);
                    }

                    if (xmlElemDeviceType is XmlElement xmlElemDeviceTypeAsXmlElement)
                    {
                        // Readers supporting the second information interface use the
                        // identification builder; otherwise identification rows are built directly
                        // from the XML attributes.
                        if (mDtmInfoReader.CheckForIDtmInformation2())
                        {
                            var newDeviceTypeRow = AddDeviceTypeToDtmCatalogWithIdentification(dtmCatalogDataSet, newDtmInfoRow, dtmProgID, xmlDTMInfo, xmlElemDeviceTypeAsXmlElement, xmlNsMgr, isDtmModule);
                            if(newDeviceTypeRow!=null)
                                newDeviceTypes.Add(newDeviceTypeRow);
                        }
                        else
                        {
                            var newDeviceTypeRow = AddDeviceTypeToDtmCatalog(dtmCatalogDataSet, newDtmInfoRow, dtmProgID, xmlDTMInfo, xmlElemDeviceTypeAsXmlElement, xmlNsMgr, isDtmModule);
                            if (newDeviceTypeRow != null)
                                newDeviceTypes.Add(newDeviceTypeRow);
                        }
                    }
                }
            }
            return newDeviceTypes.ToArray();
        }

        /// <summary>
        /// The SupportedLanguages element is required, while an empty language list is allowed.
        /// Each language element must have a LanguageId attribute, which is stored unparsed as
        /// LCID.
        /// </summary>
        private void AddLanguages(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlNode xmlElemDeviceType,
                                  XmlNamespaceManager xmlNsMgr)
        {
            var xmlElemLanguages = (XmlElement) xmlElemDeviceType.SelectSingleNode(Names.SupportedLanguages, xmlNsMgr);
            if (xmlElemLanguages == null)
            {
                var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.SupportedLanguages);
                throw new RuntimeFrameException(this, errorMessage);
            }

            var languageNodes = xmlElemLanguages.SelectNodes(Names.SupportedLanguageItems, xmlNsMgr);
            if (languageNodes == null || languageNodes.Count == 0)
                return;
            foreach (var languageNode in languageNodes)
            {
                if (languageNode is XmlElement xmlElemLanguage)
                {
                    var languagesRow = dtmCatalogDataSet.Languages.NewLanguagesRow();
                    var xmlAttrLcid = xmlElemLanguage.GetAttributeNode(Names.LanguageId);
                    if (xmlAttrLcid == null)
                    {
                        var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.Language);
                        throw new RuntimeFrameException(this, errorMessage);
                    }
                    languagesRow.LCID = xmlAttrLcid.Value;
                    languagesRow.DeviceTypeRow = deviceTypeRow;
                    dtmCatalogDataSet.Languages.AddLanguagesRow(languagesRow);
                }
            }
        }

        /// <summary>
        /// Fills the device type's own fields. A missing ID gives Guid.Empty, while a malformed one
        /// throws FormatException. IDVersion is parsed as an int and stored back as invariant text,
        /// so " 7" becomes "7" and "abc" or a missing attribute becomes "0". The nested DtmInfo
        /// element and its ModelName attribute are required; version and date default to empty.
        /// </summary>
        private void AddDeviceTypeInfo(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DeviceTypeRow deviceTypeRow, XmlElement xmlElemDeviceType,
                                       XmlNamespaceManager xmlNsMgr)
        {
            var xmlAttrId = xmlElemDeviceType.GetAttributeNode(Names.DeviceTypeId);
            deviceTypeRow.ID = xmlAttrId != null ? new Guid(xmlAttrId.Value) : Guid.Empty;
            var xmlAttrIdVersion = xmlElemDeviceType.GetAttributeNode(Names.DeviceTypeIdVersion);
            int idVersion;
            if (xmlAttrIdVersion == null || !int.TryParse(xmlAttrIdVersion.Value, out idVersion))
            {
                idVersion = 0;
            }
            deviceTypeRow.IDVersion = idVersion.ToString(CultureInfo.InvariantCulture);

            var xmlElemVersionInfo = (XmlElement) xmlElemDeviceType.SelectSingleNode(Names.DtmInfo, xmlNsMgr);
            if (xmlElemVersionInfo == null)
            {
                var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.DtmInfo);
                throw new RuntimeFrameException(this, errorMessage);
            }

            var xmlAttrVendor = xmlElemVersionInfo.GetAttributeNode(Names.Manufacturer);
            var strVendor = xmlAttrVendor != null ? xmlAttrVendor.Value : Names.ValueUnknown;
            strVendor = strVendor.Trim();
            if (string.IsNullOrEmpty(strVendor))
            {
                LogEvent(LogEventTypeEnum.eLogException,
                         Resources.DtmCatalogResources.LogErrorAttributeVendorOfDtmDeviceTypeIsEmpty);
            }

            // Uses the DeviceVendor table, separate from the DTM vendor table used for the DTM
            // info row.
            var deviceVendorRow = RetrieveDeviceVendorRow(dtmCatalogDataSet, strVendor);
            deviceTypeRow.DeviceVendorRow = deviceVendorRow;
            deviceTypeRow.Vendor = deviceVendorRow.Name;

            var xmlAttrModelName = xmlElemVersionInfo.GetAttributeNode(Names.ModelName);
            if (xmlAttrModelName == null)
            {
                var errorMessage = string.Format(CultureInfo.InvariantCulture, Resources.DtmCatalogResources.RuntimeFrameExceptionTagNotFoundInXmlDescription, Names.DeviceModelName);
                throw new RuntimeFrameException(this, errorMessage);
            }
            deviceTypeRow.Name = xmlAttrModelName.Value;

            var xmlAttrVersion = xmlElemVersionInfo.GetAttributeNode(Names.VersionNumber);
            deviceTypeRow.Version = xmlAttrVersion != null ? xmlAttrVersion.Value : string.Empty;
            var xmlAttrDate = xmlElemVersionInfo.GetAttributeNode(Names.DateOfIssue);
            deviceTypeRow.Date = xmlAttrDate != null ? xmlAttrDate.Value : string.Empty;
        }

        private DTMCatalogDataset.DeviceTypeRow AddDeviceTypeToDtmCatalog(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DTMInfoRow dtmInfoRow,
                                                                          string dtmProgID, XmlNode xmlDTMInfo, XmlElement xmlElemDeviceType,
                                                                          XmlNamespaceManager xmlNsMgr, bool isDtmModule)
        {
            // Classification and languages are added after the device type row is attached to its
            // table (their rows refer to it). The protocol rows must exist before the identification rows are
            // built from them.
            var deviceTypeRow = dtmCatalogDataSet.DeviceType.NewDeviceTypeRow();
            deviceTypeRow.FDTXML = xmlElemDeviceType.OuterXml;
            AddDeviceTypeInfo(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);
            dtmCatalogDataSet.DeviceType.AddDeviceTypeRow(deviceTypeRow);
            AddDeviceClassificationRow(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType);
            AddLanguages(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);
            AddDeviceTypeIcon(deviceTypeRow, xmlElemDeviceType, xmlNsMgr, isDtmModule);
            // Must precede AddDeviceIryTypeInfo, which reads the DTM type row set here to decide
            // how protocols are registered.
            RetrieveDtmTypeOfDeviceTypeElement(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, dtmProgID);
            AddDeviceIryTypeInfo(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);
            AddDeviceIdentificationInfo(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType);
            AddDataSetFormatInfo(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);

            // The FDT version comes from the DTM information element, so all device types of one
            // DTM yield the same version.
            var fdtVersion = InternalFactoryFdt1.CreateFdtVersion(xmlDTMInfo, xmlNsMgr);
            // A DTM that is not FDT 1.2.x throws here, failing the whole DTM and rolling back its
            // rows in BuildCatalog.
            CheckFdtVersion(dtmProgID, fdtVersion);
            var fdtVersionRow = RetrieveFdtVersionRow(dtmCatalogDataSet, fdtVersion.ConvertToNetVersion());
            // Set once per device type; every device type of a DTM writes the same version ID to
            // the shared DTM info row.
            dtmInfoRow.FdtVersionID = fdtVersionRow.FdtVersionID;
            deviceTypeRow.DTMInfoRow = dtmInfoRow;
            return deviceTypeRow;
        }

        /// <summary>
        /// Logs and throws NotSupportedException for any version outside FDT 1.2.x; the message
        /// names the DTM's ProgID.
        /// </summary>
        private void CheckFdtVersion(string dtmProgID, FDTVersion fdtVersion)
        {
            if (!fdtVersion.IsFdt12X)
            {
                var errorMessage = "DTM " + dtmProgID + ": " + Resources.RuntimeFrameResources.ArgumentExceptionSupportedVersionOfCatalogEntryIsWrong;
                LogEvent(LogEventTypeEnum.eLogException, errorMessage);
                throw new NotSupportedException(errorMessage);
            }
        }

        /// <summary>
        /// Same steps as AddDeviceTypeToDtmCatalog, except that identification rows are not added
        /// here: after the version check the device type is handed to the identification builder
        /// with its category and version, and that builder adds the rows in
        /// BuildDeviceIdentification after all DTMs.
        /// </summary>
        private DTMCatalogDataset.DeviceTypeRow AddDeviceTypeToDtmCatalogWithIdentification(DTMCatalogDataset dtmCatalogDataSet, DTMCatalogDataset.DTMInfoRow dtmInfoRow,
                                                                                            string dtmProgID, XmlNode xmlDTMInfo, XmlElement xmlElemDeviceType,
                                                                                            XmlNamespaceManager xmlNsMgr, bool isDtmModule)
        {
            var deviceTypeRow = dtmCatalogDataSet.DeviceType.NewDeviceTypeRow();
            deviceTypeRow.FDTXML = xmlElemDeviceType.OuterXml;
            AddDeviceTypeInfo(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);
            dtmCatalogDataSet.DeviceType.AddDeviceTypeRow(deviceTypeRow);
            AddDeviceClassificationRow(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType);
            AddLanguages(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);
            AddDeviceTypeIcon(deviceTypeRow, xmlElemDeviceType, xmlNsMgr, isDtmModule);
            var category = RetrieveDtmTypeOfDeviceTypeElement(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, dtmProgID);
            AddDeviceIryTypeInfo(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);
            AddDataSetFormatInfo(dtmCatalogDataSet, deviceTypeRow, xmlElemDeviceType, xmlNsMgr);

            var fdtVersion = InternalFactoryFdt1.CreateFdtVersion(xmlDTMInfo, xmlNsMgr);
            CheckFdtVersion(dtmProgID, fdtVersion);
            // Registering after CheckFdtVersion means a device type of an unsupported DTM never
            // reaches the identification builder.
            _deviceIdentificationBuilder.RegisterDeviceType(deviceTypeRow, xmlDTMInfo, xmlElemDeviceType, xmlNsMgr, category, fdtVersion);
            var fdtVersionRow = RetrieveFdtVersionRow(dtmCatalogDataSet, fdtVersion.ConvertToNetVersion());
            dtmInfoRow.FdtVersionID = fdtVersionRow.FdtVersionID;
            deviceTypeRow.DTMInfoRow = dtmInfoRow;
            return deviceTypeRow;
        }

        /// <summary>
        /// Reuses an FdtVersion row only when major, minor, revision and build all match. When a
        /// new row is added, a Build or Revision of -1, meaning the Version left it undefined, is
        /// stored as 0.
        /// </summary>
        private DTMCatalogDataset.FdtVersionRow RetrieveFdtVersionRow(DTMCatalogDataset dtmCatalogDataSet, Version version)
        {
            Func<DTMCatalogDataset.FdtVersionRow, bool> condition = row => (row.Major == version.Major &&
                          row.Minor == version.Minor &&
                          row.Revision == version.Revision &&
                          row.Build == version.Build);
            var row = dtmCatalogDataSet.FdtVersion.FirstOrDefault(condition);
            if (row != null)
                return row;
            return dtmCatalogDataSet.FdtVersion.AddFdtVersionRow(version.Major, version.Minor,
                                                           version.Build == -1 ? 0 : version.Build,
                                                           version.Revision == -1 ? 0 : version.Revision);
        }

        /// <summary>
        /// Raises BuildProgress; used both for the per-DTM ProgID and for the "ProgID i/n"
        /// device-type texts.
        /// </summary>
        private void HandleFoundDtm(int progress, string text)
        {
            _buildProgressHandler?.Invoke(this, new BuildProgressEventArgs(progress, text));
        }

        /// <summary>
        /// Subscribers may change UseForDTMCatalogue on the arguments, which BuildCatalog reads
        /// right after this call.
        /// </summary>
        private void RaiseFoundDtm(FoundFdt12xDtmEventArgs eventArgs)
        {
            _foundDtmHandler?.Invoke(this, eventArgs);
        }

        private void RaiseFoundDtmLoaded(FoundFdt12xDtmLoadedEventArgs eventArgs)
        {
            _foundDtmLoadedHandler?.Invoke(this, eventArgs);
        }

        /// <summary>
        /// Forwards reader errors with the reader's original source, not this builder, as sender.
        /// </summary>
        private void InformDtmError(object source, string errorMessage, string dtmType)
        {
            _dtmErrorHandler?.Invoke(source, errorMessage, dtmType);
        }

        /// <summary>
        /// Writes the dataset with its schema to a file when the test helper setting is enabled.
        /// The path is the configured folder plus a backslash if missing, plus the configured name,
        /// e.g. "C:\dump" and "catalog.xml" give "C:\dump\catalog.xml". Any exception, including a
        /// missing folder setting making EndsWith throw, is swallowed so the dump never fails a
        /// build.
        /// </summary>
        private void SaveDtmCatalogAsTestHelper(DataSet dataSet)
        {
            try
            {
                var enableTestHelper = Settings.GetSetting(EnvVarNames.MelmeNix_Enable_Dtm_Catalog_Test_Helper, false);
                if (enableTestHelper)
                {
                    var testHelperPath = Settings.GetSetting(EnvVarNames.MelmeNix_Dtm_Catalog_Test_Helper_Path, (string) null);
                    var path = string.Empty;
                    var sb = new StringBuilder(testHelperPath);
                    if (!testHelperPath.EndsWith("\\", StringComparison.OrdinalIgnoreCase))
                        sb.Append("\\");
                    var directoryName = Settings.GetSetting(EnvVarNames.MelmeNix_Dtm_Catalog_Test_Helper_Directory_Name, (string) null);
                    path = sb.Append(directoryName).ToString();
                    // WriteSchema stores the schema with the data, so the file can be read back
                    // into a DataSet with the same tables.
                    dataSet.WriteXml(path, XmlWriteMode.WriteSchema);
                }
            }
            catch (Exception)
            {
                //Do nothing
            }
        }
    }
}
