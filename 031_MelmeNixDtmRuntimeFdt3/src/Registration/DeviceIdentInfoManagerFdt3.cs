namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using Fdt;
    using Fdt.Dtm;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Persistence.Utilities;
    using MelmeNix.Runtime.Utilities;

    /// <summary>
    /// Implements the interface IDeviceIdentInfoManager.
    /// </summary>
    internal class DeviceIdentInfoManagerFdt3 : BaseAspectsFdt3, IDeviceIdentInfoManagerFdt3
    {
        /// <summary>
        /// Catalog service.
        /// </summary>
        private readonly IDTMCatalog catalog;

        /// <summary>
        /// The approved device idents.
        /// </summary>
        private readonly List<DeviceIdentificationData> approvedDeviceIdents;

        /// <summary>
        /// The pending update ident info files.
        /// </summary>
        private readonly List<DeviceIdentificationData> pendingUpdateDeviceIdents;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceIdentInfoManagerFdt3"/> class.
        /// </summary>
        /// <param name="baseAspects">The <see cref="BaseAspects"/>.</param>
        /// <param name="catalog">Reference to catalog service.</param>
        public DeviceIdentInfoManagerFdt3(IBaseAspects baseAspects, IDTMCatalog catalog)
            : base(baseAspects)
        {
            // Both lists start empty, so queries return nothing until ConfirmUpdate has run at
            // least once.
            this.catalog = catalog;
            this.approvedDeviceIdents = new List<DeviceIdentificationData>();
            this.pendingUpdateDeviceIdents = new List<DeviceIdentificationData>();
        }

        /// <summary>
        /// Updates the device ident info.
        /// </summary>
        /// <param name="deviceIdentInfos">Device ident info collection.</param>
        /// <param name="deviceTypeId">Device type id.</param>
        /// <param name="busProtocol">Protocol id.</param>
        public void AddDeviceIdents(
            IEnumerable<DeviceIdentInfo> deviceIdentInfos,
            Guid deviceTypeId,
            BusProtocol busProtocol)
        {
            foreach (var info in deviceIdentInfos)
            {
                // Additions are only staged; queries and matching see them only after
                // ConfirmUpdate.
                this.pendingUpdateDeviceIdents.Add(new DeviceIdentificationData(info, deviceTypeId, busProtocol));
            }
        }

        /// <summary>
        /// Updates the device ident info.
        /// </summary>
        /// <param name="deviceIdentInfo">Device ident info to add.</param>
        /// <param name="deviceTypeId">Device type id.</param>
        /// <param name="busProtocol">Protocol id.</param>
        public void AddDeviceIdent(
            DeviceIdentInfo deviceIdentInfo,
            Guid deviceTypeId,
            BusProtocol busProtocol)
        {
            this.pendingUpdateDeviceIdents.Add(new DeviceIdentificationData(deviceIdentInfo, deviceTypeId, busProtocol));
        }

        /// <summary>
        /// Confirm the pending device-ident update.
        /// </summary>
        public void ConfirmUpdate()
        {
            // Confirming replaces the approved set entirely rather than merging, so anything not
            // re-added is lost.
            this.approvedDeviceIdents.Clear();
            this.approvedDeviceIdents.AddRange(this.pendingUpdateDeviceIdents);
            this.pendingUpdateDeviceIdents.Clear();
        }

        /// <summary>
        /// Discard the pending device-ident update.
        /// </summary>
        public void DiscardUpdate()
        {
            // Only staged entries are dropped; the approved set stays unchanged.
            this.pendingUpdateDeviceIdents.Clear();
        }

        /// <summary>
        /// Query the DeviceIdentInfo collection by device-type id.
        /// </summary>
        /// <param name="deviceTypeId">The id which should be queried.</param>
        /// <param name="busProtocol">The protocol id.</param>
        /// <returns>Returns the queried object.</returns>
        public List<DeviceIdentInfo> GetDeviceIdentInfoByCategory(
            Guid deviceTypeId,
            BusProtocol busProtocol)
        {
            // Each approved entry must have a non-null BusProtocol here, otherwise IsProtocolEqual
            // throws.
            Func<DeviceIdentificationData, bool> predicate = (ident) =>
                    ident.DeviceTypeId == deviceTypeId && ident.IsProtocolEqual(busProtocol);

            return this.approvedDeviceIdents.Where(predicate)
                .Select(ident => ident.DeviceIdentInfo)
                .ToList();
        }

        /// <summary>
        /// Gets the device type id for the device ident info.
        /// </summary>
        /// <param name="deviceIdentInfo">Device ident info.</param>
        /// <returns>The device type guid.</returns>
        public Guid GetDeviceTypeId(DeviceIdentInfo deviceIdentInfo)
        {
            // The lookup compares references, so only the exact instance handed out by this
            // manager is found; an equal copy returns Guid.Empty.
            var entry =
                this.approvedDeviceIdents.FirstOrDefault(data => (object)data.DeviceIdentInfo == deviceIdentInfo);

            if (entry != null)
            {
                return entry.DeviceTypeId;
            }

            return Guid.Empty;
        }

        /// <summary>
        /// Matches the specified scan info.
        /// </summary>
        /// <param name="scanInfo">The scan info.</param>
        /// <returns>Returns the match results.</returns>
        public List<MatchingDeviceResult> MatchDeviceScanInfo(DeviceScanInfo scanInfo)
        {
            // One analyzer is created per call and reused for every matching entry.
            var knownTypesAnalyzer = UtilitiesFactory.CreateKnownTypesAnalyzer(false);

            var res = new List<MatchingDeviceResultFdt3>();

            // Entries with the scanned protocol are ordered ahead of the rest, so their results
            // win the duplicate check on device type below.
            var sameProtocolEntries = this.approvedDeviceIdents.Where(
                m =>
                    m.BusProtocol != null
                    && m.BusProtocol.ProtocolId
                    == scanInfo.ProtocolId);

            // Entries with a null BusProtocol fall into neither query and are never matched.
            var otherProtocolEntries =
                this.approvedDeviceIdents.Where(m => m.BusProtocol != null
                                                          && m.BusProtocol.ProtocolId
                                                          != scanInfo.ProtocolId);

            var orderedEntries = new List<DeviceIdentificationData>(sameProtocolEntries);

            orderedEntries.AddRange(otherProtocolEntries);

            foreach (var entry in orderedEntries)
            {
                // The result starts at None so that an entry taking neither branch adds nothing.
                var matchResult = new DeviceIdentMatchResult(MatchLevel.None);

                try
                {
                    if (entry.BusProtocol.ProtocolId == scanInfo.ProtocolId)
                    {
                        // Use standard matching process
                        matchResult = entry.DeviceIdentInfo.Match(scanInfo);
                    }
                    else if (BaseAspects.HartBasicAndFskInteroperabilityEnabled
                             && HartOperations.IsHartBasicOrFsk(entry.BusProtocol)
                             && HartOperations.IsHartBasicOrFsk(scanInfo.ProtocolId)
                             && HartOperations.IsHartBasicOrFskDeviceScanInfo(scanInfo))
                    {
                        // If the device protocol id (provided by the detected device) is Basic or
                        // FSK but the protocol identification (provided by the DTM) is FSK or Basic,
                        // set the protocol identification to Basic or FSK to enable match.

                        // Clone device scan info to work with a copy of this.
                        var clonedScanInfo = scanInfo.Clone();
                        // This stays false when the entry is neither Basic nor FSK, or when the
                        // protocol change fails, and then the match is skipped.
                        var hartSet = false;

                        if (HartOperations.IsHartBasic(entry.BusProtocol))
                        {
                            hartSet = HartOperations.ChangeHartDeviceScanInfoBusProtocolId(
                                clonedScanInfo,
                                HartOperations.HartBasic);
                        }
                        else if (HartOperations.IsHartFsk(entry.BusProtocol))
                        {
                            hartSet = HartOperations.ChangeHartDeviceScanInfoBusProtocolId(
                                clonedScanInfo,
                                HartOperations.HartFsk);
                        }

                        // If an updated protocol id was set for the cloned scan info, continue with comparison.
                        if (hartSet)
                        {
                            // Check if device ident match DeviceScanInfo.
                            matchResult = entry.DeviceIdentInfo.Match(clonedScanInfo);
                        }
                    }
                }
                catch (Exception)
                {
                    /*
                     * Only one exception will be caught at this point.
                    * More specific: An invalid Uuid (e.g. {D071405C-A7AD-641L-A7A7-74CBEA22C5AE}) contained in
                    * the DeviceIdentInfo object will cause an exception when the Uuid string is parsed into a Uuid object which
                    * uses the Guid type. This should be the only expected exception, which is catched here generally.
                    * Since no valid Uuid can be extracted, the match result must be set to none.
                    */
                    matchResult.MatchLevel = MatchLevel.None;
                }

                // Add to result set if and only if the match is successful
                if (matchResult.MatchLevel != MatchLevel.None)
                {
                    // Entries are known types of the device ident info! -> current parameter
                    var knownTypes = knownTypesAnalyzer.GetKnownTypes<DeviceIdentInfo>(entry.DeviceIdentInfo);

                    // No hash calculator is supplied, so only the serialized bytes are used.
                    var serializer = new StandardSerializer((IHashCalculator)null);

                    // Serialize DeviceIdentInfo
                    var deviceIdentInfo = Convert.ToBase64String(
                        serializer.Serialize(entry.DeviceIdentInfo, knownTypes));

                    // Create XQuery from DeviceIdentInfo stored in
                    // the DeviceIdent table
                    var xQueryIdentInfo = string.Format(
                        CultureInfo.InvariantCulture,
                        global::t.ek(775145421),
                        deviceIdentInfo);

                    // An empty device expression is passed, so only the ident-info expression
                    // filters the query.
                    var xQueryDevice = string.Empty;

                    // For each device ident data in the DeviceIdent table
                    // the search expression will be evaluated.
                    // The idea is to perform an XQuery with the DeviceIdentInfo-
                    // element in the DeviceIdent table as a ROOT and the generated
                    // DeviceIdentInfo XQuery as the search expression. As a result
                    // every match provided by the query will fit to the given
                    // DeviceIdentInfo-parameter.
                    // In addition to the match condition, since more then one
                    // device can be referenced by a DeviceIdentInfo, executing
                    // the expression for each deviceIdentData will provide
                    // a result for each match condition. Adding the result to
                    // the result set will guarantee a result collection that
                    // will not have any duplicate devices inside.
                    foreach (var deviceIdentData in this.catalog.DeviceIdentificationQuery(xQueryIdentInfo, xQueryDevice))
                    {
                        // Rows with no device type cannot be tied to an entry and are skipped.
                        if (deviceIdentData.DeviceTypes != null)
                        {
                            // For example, if two entries both match device type A, only the first
                            // one adds a result, which keeps the output free of duplicate device
                            // types.
                            var deviceTypeId = deviceIdentData.DeviceTypes.Id;

                            Predicate<MatchingDeviceResultFdt3> predicate = x =>
                                {
                                    var identificationEntry = x.DeviceIdentificationEntry;
                                    return identificationEntry != null && identificationEntry.DeviceTypes?.Id == deviceTypeId;
                                };

                            // The catalog row has to belong to the entry's own device type; rows
                            // of other device types returned by the query are ignored.
                            if (entry.DeviceTypeId == deviceTypeId && !res.Exists(predicate))
                            {
                                res.Add(new MatchingDeviceResultFdt3(
                                    matchResult,
                                    scanInfo,
                                    entry.DeviceIdentInfo,
                                    deviceIdentData));
                            }
                        }
                    }
                }
            }

            // The FDT 3 results are upcast to the base type in the same order.
            return
                new List<MatchingDeviceResult>(
                    res.ConvertAll(new Converter<MatchingDeviceResultFdt3, MatchingDeviceResult>(x => x)));
        }

        /// <summary>
        /// Internal class for handling additional information.
        /// </summary>
        private sealed class DeviceIdentificationData
        {
            /// <summary>
            /// DeviceIdentInfo inside deviceIdentificationEntry
            /// </summary>
            private DeviceIdentInfo deviceIdentInfo;

            /// <summary>
            /// Type Uuid of the device
            /// </summary>
            private Guid deviceTypeId;

            /// <summary>
            /// Protocol Uuid of the deviceIdentEntry
            /// </summary>
            private BusProtocol busProtocol;

            /// <summary>
            /// Initializes a new instance of the <see cref="DeviceIdentificationData"/> class.
            /// </summary>
            /// <param name="deviceIdentInfo">DeviceIdentInfo of the parent DeviceIdentEntry</param>
            /// <param name="deviceTypeId">Uuid of the parent DeviceIdentEntry</param>
            /// <param name="busProtocol">The provider protocol of the parent FdtIdentEntry</param>
            public DeviceIdentificationData(DeviceIdentInfo deviceIdentInfo, Guid deviceTypeId, BusProtocol busProtocol)
            {
                // The values are set only at construction, so the instance cannot be changed
                // afterwards.
                this.SetDeviceIdentInfo(deviceIdentInfo);
                this.SetDeviceTypeId(deviceTypeId);
                this.SetBusProtocol(busProtocol);
            }

            /// <summary>
            /// Gets DeviceIdentInfo
            /// </summary>
            public DeviceIdentInfo DeviceIdentInfo
            {
                get { return this.deviceIdentInfo; }
            }

            /// <summary>
            /// Gets DeviceTypeId
            /// </summary>
            public Guid DeviceTypeId
            {
                get { return this.deviceTypeId; }
            }

            /// <summary>
            /// Gets BusProtocol
            /// </summary>
            public BusProtocol BusProtocol
            {
                get { return this.busProtocol; }
            }

            /// <summary>
            /// Sets DeviceIdentInfo
            /// </summary>
            /// <param name="deviceIdentInfo">Instance of DeviceIdentInfo</param>
            private void SetDeviceIdentInfo(DeviceIdentInfo deviceIdentInfo)
            {
                this.deviceIdentInfo = deviceIdentInfo;
            }

            /// <summary>
            /// Sets DeviceTypeId
            /// </summary>
            /// <param name="deviceTypeId">Value of DeviceTypeId</param>
            private void SetDeviceTypeId(Guid deviceTypeId)
            {
                this.deviceTypeId = deviceTypeId;
            }

            /// <summary>
            /// Sets BusProtocol
            /// </summary>
            /// <param name="busProtocol">Value of BusProtocol</param>
            private void SetBusProtocol(BusProtocol busProtocol)
            {
                this.busProtocol = busProtocol;
            }

            /// <summary>
            /// Determines whether bus protocols are equal.
            /// </summary>
            /// <param name="scanBusProtocol">Protocol implementation object to compare this value with</param>
            /// <returns>True - if protocols are equal, False - if this object and the specified one are different.</returns>
            public bool IsProtocolEqual(BusProtocol scanBusProtocol)
            {
                // This throws if either protocol is null.
                return this.BusProtocol.ProtocolId == scanBusProtocol.ProtocolId;
            }
        }
    }
}
