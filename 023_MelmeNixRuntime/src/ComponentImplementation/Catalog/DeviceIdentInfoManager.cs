using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Fdt;
using Fdt.Dtm;
using Fdt.FrameComponent.Utilities;
using Fdt.Transformers;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.SessionManagement;

namespace MelmeNix.Runtime.ComponentImplementation.Catalog
{
    /// <summary>
    /// Constant values for the FDT DTM catalog.
    /// </summary>
    internal class DtmCatalogConstants
    {
        /// <summary>Separator between the type names of a device ident types string.</summary>
        public const string KnownTypeSeparator = "\n";
    }

    /// <summary>
    /// Helper class for the GenericDevice association.
    /// </summary>
    internal static class Fdt2DeviceIdentTypesHelper
    {
        /// <summary>
        /// Builds "type\nknown1\nknown2…": the ident type name comes first, followed by its known
        /// types; GetDeviceIdentTypes reverses this.
        /// </summary>
        public static string GetDeviceIdentTypesString(DeviceIdentInfo deviceIdentInfo, KnownTypesAnalyzer knownTypesAnalyzer)
        {
            if (deviceIdentInfo == null)
            {
                throw new ArgumentNullException("deviceIdentInfo");
            }

            if (knownTypesAnalyzer == null)
            {
                throw new ArgumentNullException("knownTypesAnalyzer");
            }

            var knownTypes = knownTypesAnalyzer.GetKnownTypes(deviceIdentInfo);
            string deviceIdentTypeName = FdtDatatypeHelper.GetFdtAssemblyQualifiedName(deviceIdentInfo.GetType());
            var sb = new StringBuilder(deviceIdentTypeName);
            if (knownTypes != null)
            {
                foreach (Type knownType in knownTypes)
                {
                    sb.Append(DtmCatalogConstants.KnownTypeSeparator);
                    sb.Append(FdtDatatypeHelper.GetFdtAssemblyQualifiedName(knownType));
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Same format as the overload above, but the caller supplies the known types directly.
        /// </summary>
        public static string GetDeviceIdentTypesString(DeviceIdentInfo deviceIdentInfo, IEnumerable<Type> knownTypes)
        {
            if (deviceIdentInfo == null)
            {
                throw new ArgumentNullException("deviceIdentInfo");
            }

            string deviceIdentTypeName = FdtDatatypeHelper.GetFdtAssemblyQualifiedName(deviceIdentInfo.GetType());
            var sb = new StringBuilder(deviceIdentTypeName);
            if (knownTypes != null)
            {
                foreach (Type knownType in knownTypes)
                {
                    sb.Append(DtmCatalogConstants.KnownTypeSeparator);
                    sb.Append(FdtDatatypeHelper.GetFdtAssemblyQualifiedName(knownType));
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Splits a string made by GetDeviceIdentTypesString; the first name becomes the ident type
        /// and the rest, if any, the known types.
        /// </summary>
        public static void GetDeviceIdentTypes(string deviceIdentTypesString, out Type deviceIdentType, out IEnumerable<Type> deviceIdentKnownTypes)
        {
            if (deviceIdentTypesString == null)
            {
                throw new ArgumentNullException("deviceIdentTypesString");
            }

            // Only the empty case can get here, because null has already been rejected above.
            if (string.IsNullOrEmpty(deviceIdentTypesString))
            {
                throw new ArgumentException("Argument 'deviceIdentTypesString' can't be empty.");
            }

            string[] deviceIdentTypeNames = deviceIdentTypesString.Split(new[] { DtmCatalogConstants.KnownTypeSeparator }, StringSplitOptions.None);
            var knownTypes = new List<Type>();
            foreach(string typeName in deviceIdentTypeNames)
            {
                // Type.GetType returns null for names it cannot resolve, so the list may hold null
                // entries.
                knownTypes.Add(Type.GetType(typeName));
            }

            // Split always returns at least one element, so in practice this branch is not
            // reached.
            if (knownTypes.Count == 0)
            {
                deviceIdentType = null;
                deviceIdentKnownTypes = null;
            }
            else
            {
                deviceIdentType = knownTypes[0];

                if (knownTypes.Count == 1)
                {
                    deviceIdentKnownTypes = null;
                }
                else
                {
                    // Removing the ident type leaves only the known types, which are returned in
                    // their original order.
                    knownTypes.RemoveAt(0);
                    deviceIdentKnownTypes = knownTypes;
                }
            }
        }
    }

    /// <summary>
    /// A DeviceIdent manager.
    /// </summary>
    internal class DeviceIdentInfoManager
    {
        /// <summary>
        /// A value for the tracing category.
        /// </summary>
        private const string TracingCategory = "fdtCONTAINER component";

        /// <summary>
        /// A list of device idents.
        /// </summary>
        private readonly List<IdentData> _deviceIdents;

        /// <summary>
        /// A list with scanned but not confirmed device idents. 
        /// </summary>
        private readonly List<IdentData> _updateCache;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceIdentInfoManager"/> class.
        /// </summary>
        public DeviceIdentInfoManager()
        {
            _deviceIdents = new List<IdentData>();
            _updateCache = new List<IdentData>();
        }

        internal ISession Session { get; set; } //*SESSION*

        private EventLoggingAspect EventLoggingAspect { get; set; }

        /// <summary>
        /// Adds device idents to the device ident manager.
        /// </summary>
        /// <param name="deviceIdentInfos">The device indent info.</param>
        /// <param name="deviceId">The device identifier.</param>
        /// <param name="busCategory">The bus category.</param>
        public void AddDeviceIdents(IEnumerable<DeviceIdentInfo> deviceIdentInfos, Guid deviceId, BusCategory busCategory)
        {
            // Scanned idents are only staged here; they are not visible to lookups until
            // ConfirmUpdate.
            foreach (var di in deviceIdentInfos)
            {
                _updateCache.Add(new IdentData(di, deviceId, busCategory));
            }
        }

        /// <summary>
        /// Adds a device ident to the device ident manager.
        /// </summary>
        /// <param name="deviceIdentInfo">The device info ident.</param>
        /// <param name="deviceId">The device identifier.</param>
        /// <param name="busCategory">The bus category.</param>
        public void AddDeviceIdent(DeviceIdentInfo deviceIdentInfo, Guid deviceId, BusCategory busCategory)
        {
            _updateCache.Add(new IdentData(deviceIdentInfo, deviceId, busCategory));
        }

        /// <summary>
        /// Rebuilds the current Device idents.
        /// </summary>
        public void ConfirmUpdate()
        {
            // Replaces the whole set instead of merging, so idents that are no longer staged
            // disappear.
            _deviceIdents.Clear();
            _deviceIdents.AddRange(_updateCache);
            _updateCache.Clear();
        }

        /// <summary>
        /// Discards the current update.
        /// </summary>
        public void DiscardUpdate()
        {
            _updateCache.Clear();
        }

        /// <summary>
        /// Gets the device ident info by category.
        /// </summary>
        /// <param name="deviceId">The device id of device where the device ident info belongs to.</param>
        /// <param name="requiredProtocol">The protocol information.</param>
        /// <returns></returns>
        public List<DeviceIdentInfo> GetDeviceIdentInfoByCategory(Guid deviceId, BusCategory requiredProtocol)
        {
            // Match treats an ident stored with a null category as not matched.
            return _deviceIdents.Where(i => i.DeviceId == deviceId && i.Match(requiredProtocol)).Select(i => i.DeviceIdentInfo).ToList();
        }

        /// <summary>
        /// Matches the Fdt2 device scan info.
        /// </summary>
        /// <param name="deviceScanInfo">The device scan information.</param>
        /// <param name="dtmCatalog">The DTM catalog.</param>
        /// <returns>A List of matching objects for the scan info.</returns>
        public List<MatchingDeviceResult> MatchFdt2DeviceScanInfo(DeviceScanInfo deviceScanInfo, IDTMCatalog dtmCatalog)
        {
            var resultList = new List<MatchingDeviceResult>();
            foreach (var identData in _deviceIdents)
            {
                DeviceIdentMatchResult matchLevel = new DeviceIdentMatchResult(MatchLevel.NotMatched);

                try
                {
                    // Only idents on the scanned protocol are tested; a null category counts as
                    // not matched.
                    if (identData.BusCategory != null && identData.BusCategory.ProtocolId == deviceScanInfo.ProtocolId)
                    {
                        matchLevel = identData.DeviceIdentInfo.Match(deviceScanInfo);
                    }
                }
                catch (Exception)
                {
                    // A Match that throws is treated as not matched, so one faulty ident does not
                    // abort the scan.
                    matchLevel.MatchLevel = MatchLevel.NotMatched;
                }

                if (matchLevel.MatchLevel != MatchLevel.NotMatched)
                {
                    var serializedDeviceIdent = DataContractHelper.Serialize(identData.DeviceIdentInfo);
                    // Single quotes are doubled so the serialized XML can sit inside the quoted
                    // query literal.
                    var query = string.Format(CultureInfo.InvariantCulture, "FDTXML = '{0}'", (serializedDeviceIdent ?? string.Empty).Replace("'", "''"));
                    var entries = dtmCatalog.DeviceIdentificationQuery(query, string.Empty);
                    // A result is added only when exactly one catalog entry matches; zero or
                    // several entries drop the ident.
                    if (entries.Length == 1)
                    {
                        resultList.Add(new Fdt2MatchingDeviceResult(matchLevel, deviceScanInfo, identData.DeviceIdentInfo, entries[0]));
                    }
                }
            }

            return resultList;
        }


        /// <summary>
        /// Gets the device type id.
        /// </summary>
        /// <param name="deviceIdentInfo">The device ident info.</param>
        /// <returns>The device id</returns>
        public Guid GetDeviceTypeId(DeviceIdentInfo deviceIdentInfo)
        {
            // Compares by reference, so only the same instance that was stored is found.
            IdentData identData = _deviceIdents.FirstOrDefault(i => i.DeviceIdentInfo == deviceIdentInfo);
            if (identData == null)
            {
                // Guid.Empty means the ident is not in the confirmed set.
                return Guid.Empty;
            }

            return identData.DeviceId;
        }

        /// <summary>
        /// Something is tracing at least Informations, Warnings and Errors.
        /// </summary>
        /// <param name="eventType">The type of the event.</param>
        /// <param name="message">The message.</param>
        protected virtual void LogEvent(LogEventTypeEnum eventType, string message)
        {
            EventLoggingAspect eventLoggingAspect = this.EventLoggingAspect;
            if (eventLoggingAspect == null)
            {
                return;
            }

            LogEvent logEvent = new LogEvent {Type = eventType, Source = TracingCategory, Message = message};
            eventLoggingAspect.LogEvent(logEvent);
            // The session log is written only after the logging aspect, and only when both exist.
            if (Session != null) Session.LogEvent(logEvent);//*SESSION*
        }

        private static SimpleIdentAttribute ConvertDeviceScanValueToSimpleIdentAttribute(DeviceScanValue deviceScanValue)
        {
            // A missing scan value becomes an empty name with "NOT_APPLICABLE", so Match still
            // receives a value.
            return (deviceScanValue != null) ? new SimpleIdentAttribute(deviceScanValue.ProtocolSpecificName, deviceScanValue.Value) : new SimpleIdentAttribute(string.Empty, "NOT_APPLICABLE");
        }

        /// <summary>
        /// Matches FDT 1.2x device types.
        /// </summary>
        /// <param name="deviceScanInfo">The device scan information.</param>
        /// <param name="dtmCatalog">The DTM catalog.</param>
        /// <param name="transformer2">The transformer.</param>
        /// <returns>A List of matching objects for the scan info.</returns>
        public List<MatchingDeviceResult> MatchFdt12xDeviceTypes(DeviceScanInfo deviceScanInfo, IDTMCatalog dtmCatalog, FdtScanSchemaTransformer2 transformer2)
        {
            var resultList = new List<MatchingDeviceResult>();
            SimpleIdentAttribute manufId = ConvertDeviceScanValueToSimpleIdentAttribute(deviceScanInfo.ManufacturerId);
            SimpleIdentAttribute devTypeId = ConvertDeviceScanValueToSimpleIdentAttribute(deviceScanInfo.DeviceTypeId);
            SimpleIdentAttribute devSWRev = ConvertDeviceScanValueToSimpleIdentAttribute(deviceScanInfo.SoftwareRevision);
            SimpleIdentAttribute devHWRev = ConvertDeviceScanValueToSimpleIdentAttribute(deviceScanInfo.HardwareRevision);

            // get all device identification entries for the given protocol id
            string tmpQuery = string.Format(CultureInfo.InvariantCulture, "ProtocolID = Convert('{0}', System.Guid)", deviceScanInfo.ProtocolId);
            var entries = dtmCatalog.DeviceIdentificationQuery(tmpQuery, string.Empty);
            var tmpMatches = new List<DeviceIdentEntryMatch>();
            // The catalog is filtered by protocol only; the identity checks happen in code below.
            foreach (DTMCatalogData.DeviceIdentificationEntry entry in entries)
            {
                // ident info has to support FDT1
                if (entry.SupportsFdt1Versions)
                {
                    var entryManufId = entry.ManufacturerId;
                    var entryDevTypeId = entry.DeviceTypeId;
                    var entryDevSWRev = entry.SoftwareRevision;
                    var entryDevHWRev = entry.HardwareRevision;
                    var supportLevel = entry.SupportLevel;

                    // at least manufacturer id and device type must match
                    if (entryManufId.Match(manufId) && entryDevTypeId.Match(devTypeId))
                    {
                        // Counts how many of the two revisions differ: 0 means both match and 2
                        // means neither does.
                        int numberOfNotMatched = 2;
                        if (entryDevSWRev.Match(devSWRev))
                        {
                            numberOfNotMatched--;
                        }

                        if (entryDevHWRev.Match(devHWRev))
                        {
                            numberOfNotMatched--;
                        }

                        // The entry's support level chooses the reported match level; it does not
                        // change the ordering.
                        DeviceIdentMatchResult matchResultLevel =
                            supportLevel.Value.Equals(
                                "identSupport",
                                StringComparison.InvariantCultureIgnoreCase)
                                ? new DeviceIdentMatchResult(
                                    MatchLevel.AllMatchedWithAdditionalProductInformationPatternSupport)
                                : new DeviceIdentMatchResult(MatchLevel.AllMatched);

                        DeviceIdentEntryMatch match = new DeviceIdentEntryMatch(numberOfNotMatched, matchResultLevel, entry);
                        tmpMatches.Add(match);
                    }
                }
            }

            // sort correponding to how much have matched
            tmpMatches.Sort();

            // add entries
            foreach(DeviceIdentEntryMatch match in tmpMatches)
            {
                DeviceIdentInfo deviceIdentInfo = null;

                try
                {
                    string xmlCode = match.DeviceIdentificationEntry.FdtXml;
                    FdtList<DeviceIdentInfo> identInfos = transformer2.CreateDeviceIdentInfoFromXML(xmlCode);
                    if (identInfos.Count > 0)
                    {
                        deviceIdentInfo = identInfos.FirstOrDefault();
                    }
                }
                catch (FdtXmlTransformationException fxte)
                {
                    // A transformation failure is only logged, and the entry is still returned
                    // with a null ident info.
                    this.LogEvent(LogEventTypeEnum.fdtInfo, fxte.Message);
                }

                resultList.Add(new Fdt2MatchingDeviceResult(match.MatchResultLevel, deviceScanInfo, deviceIdentInfo, match.DeviceIdentificationEntry));
            }

            return resultList;
        }

        private class IdentData
        {
            /// <summary>
            /// Initializes a new instance of the <see cref="IdentData"/> class.
            /// </summary>
            /// <param name="deviceIdentInfo">The device ident info.</param>
            /// <param name="deviceId">The device id.</param>
            /// <param name="busCategory">The bus category.</param>
            public IdentData(DeviceIdentInfo deviceIdentInfo, Guid deviceId, BusCategory busCategory)
            {
                DeviceIdentInfo = deviceIdentInfo;
                DeviceId = deviceId;
                BusCategory = busCategory;
            }

            /// <summary>
            /// Gets the device ident info.
            /// </summary>
            public DeviceIdentInfo DeviceIdentInfo { get; private set; }

            /// <summary>
            /// Gets the device id.
            /// </summary>
            public Guid DeviceId { get; private set; }

            /// <summary>
            /// Gets the bus category.
            /// </summary>
            public BusCategory BusCategory { get; private set; }

            /// <summary>
            /// Matches the specified bus category.
            /// </summary>
            /// <param name="busCategory">The bus category.</param>
            /// <returns>true if the bus protocol matches otherwise false</returns>
            public bool Match(BusCategory busCategory)
            {
                // Both the protocol and the communication type must be equal.
                return BusCategory != null && BusCategory.ProtocolId == busCategory.ProtocolId && BusCategory.CommunicationType == busCategory.CommunicationType;
            }
        }

        /// <summary>
        /// Describes a match between a FDT2.0 device identification entry and the matched FDT 1.2.x device types.
        /// </summary>
        private class DeviceIdentEntryMatch : IComparable
        {
            /// <summary>
            /// Gets the number of not matched manufacturer ids, device type ids, hw and sw revisions.
            /// </summary>
            /// <value>
            /// The number of not matched manufacturer ids, device type ids, hw and sw revisions.
            /// </value>
            private int NumberOfNotMatched { get; set; }

            /// <summary>
            /// Gets the match result level.
            /// </summary>
            /// <value>
            /// The match result level.
            /// </value>
            public DeviceIdentMatchResult MatchResultLevel { get; private set; }

            /// <summary>
            /// Gets the device ident entry.
            /// </summary>
            /// <value>
            /// The device ident entry.
            /// </value>
            public DTMCatalogData.DeviceIdentificationEntry DeviceIdentificationEntry { get; private set; }

            /// <summary>
            /// Initializes a new instance of the <see cref="DeviceIdentEntryMatch"/> class.
            /// </summary>
            /// <param name="numberOfNotMatched">The number of not matched manufacturer ids, device type ids, hw and sw revisions.</param>
            /// <param name="matchResultLevel">The match result level</param>
            /// <param name="deviceIdentificationEntry">The device ident entry.</param>
            public DeviceIdentEntryMatch(int numberOfNotMatched, DeviceIdentMatchResult matchResultLevel, DTMCatalogData.DeviceIdentificationEntry deviceIdentificationEntry)
            {
                NumberOfNotMatched = numberOfNotMatched;
                MatchResultLevel = matchResultLevel;
                DeviceIdentificationEntry = deviceIdentificationEntry;
            }

            /// <summary>
            /// Compares the current object to another object of the same type.
            /// </summary>
            /// <param name="obj">An object to compare with this object.</param>
            /// <returns>
            /// A value that indicates the relative order of the objects being compared. The return value has the following meanings: Value Meaning Less than zero This object is less than the <paramref name="obj"/> parameter.Zero This object is equal to <paramref name="obj"/>. Greater than zero This object is greater than <paramref name="obj"/>. 
            /// </returns>
            public int CompareTo(object obj)
            {
                int numberOfNotMatchedOther = 0;
                DeviceIdentEntryMatch matchOther = obj as DeviceIdentEntryMatch;
                if (matchOther != null)
                {
                    numberOfNotMatchedOther = matchOther.NumberOfNotMatched;
                }

                // A null or foreign object counts as 0 mismatches, so any match with mismatches
                // sorts after it.
                return NumberOfNotMatched - numberOfNotMatchedOther;
            }
        }
    }
}
