/*
 * Picks, for one identified device, the catalog entries that fit it and rates each one. GetMatches
 * narrows the entry list in a fixed order: first manufacturer and device type, then hardware
 * revision, software revision, bus protocol version and custom idents, each stage gated by a named
 * setting. When that leaves zero or several entries, the entries that passed the first two stages
 * are ranked by how many of the later four checks each passes on its own. The survivors, and then
 * the other first-stage entries, become MatchingDeviceResultFdt1 items whose rating comes from
 * each entry's support level.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Resources;
using Fdt;

namespace MelmeNix.Runtime.ComponentImplementation.Catalog
{
    /// <summary>
    /// LogEvent and Settings are used unqualified and are not declared here, so they come from
    /// BaseAspectsCore.
    /// </summary>
    internal class MatchingManager : BaseAspectsCore, IMatchingManager
    {
        /// <summary>
        /// The catalog reaches the base through an as cast, so a catalog that does not implement
        /// IBaseAspects arrives there as null.
        /// </summary>
        public MatchingManager(IDTMCatalog extendedFacade)
            : base(extendedFacade as IBaseAspects)
        { }

        /// <summary>
        /// Always returns at least one result. A null deviceInfo or devices throws
        /// ArgumentNullException. An empty devices list passes through every stage untouched and
        /// ends as the single Unsuitable placeholder.
        /// </summary>
        List<MatchingDeviceResult> IMatchingManager.GetMatches(IGeneralDeviceIdentificationInfo deviceInfo, List<IDeviceIdentificationEntry> devices, bool returnPartialResults)
        {
            if (deviceInfo == null)
            {
                throw new ArgumentNullException("deviceInfo");
            }
            if (devices == null)
            {
                throw new ArgumentNullException("devices");
            }

            List<IDeviceIdentificationEntry> resultDevices = new List<IDeviceIdentificationEntry>();

            // Only this array is read from now on, so the caller's list is not changed by the
            // filters below.
            IDeviceIdentificationEntry[] devicesArray = devices.ToArray();
            if (_IsSettingsStrictMatching("Settings_StrictSearch"))
            {
                // Fills resultDevices with the entries that pass the manufacturer check; with the
                // setting off, every entry is copied unfiltered.
                MatchStrictManufacturer(deviceInfo, devicesArray, resultDevices);
            }
            else
            {
                resultDevices.AddRange(devicesArray);
            }

            if (_IsSettingsStrictMatching("Settings_DeviceTypesExactMatch"))
            {
                // Removes in place the entries whose device type id is missing or does not match.
                MatchStrictDeviceType(deviceInfo, resultDevices);
            }

            // Snapshot of the entries that passed the manufacturer and device type stages, taken
            // before the revision filters. It feeds both the distance ranking and the extra
            // results at the end, and it is null when nothing passed, which turns both of those
            // off.
            IDeviceIdentificationEntry[] suitableDevices = resultDevices.Count > 0 ? resultDevices.ToArray() : null;

            // Each of the four later filters is skipped when exactly one entry is left and its
            // support level is unsuitable, so such an entry stays in the list. The guard is
            // evaluated again before each filter, because every filter may shrink the list.
            if (_IsSettingsStrictMatching("Settings_RevisionExactMatch") && !(resultDevices.Count == 1 && resultDevices[0].SupportLevel.Value.Equals("unsuitable", StringComparison.InvariantCultureIgnoreCase)))
            {
                MatchStrictHardwareRevision(deviceInfo, resultDevices);
            }

            if (_IsSettingsStrictMatching("Settings_SoftwareRevisionExactMatch") && !(resultDevices.Count == 1 && resultDevices[0].SupportLevel.Value.Equals("unsuitable", StringComparison.InvariantCultureIgnoreCase)))
            {
                MatchStrictSoftwareRevision(deviceInfo, resultDevices);
            }

            if (_IsSettingsStrictMatching("Settings_BusProtocolExactMatch") && !(resultDevices.Count == 1 && resultDevices[0].SupportLevel.Value.Equals("unsuitable", StringComparison.InvariantCultureIgnoreCase)))
            {
                MatchStrictBusProtocolVersion(deviceInfo, resultDevices);
            }

            if (_IsSettingsStrictMatching("Settings_CustomIdentsExactMatch") && !(resultDevices.Count == 1 && resultDevices[0].SupportLevel.Value.Equals("unsuitable", StringComparison.InvariantCultureIgnoreCase)))
            {
                MatchStrictCustomIdents(deviceInfo, resultDevices);
            }

            // Exactly one survivor is used as it is; zero or several survivors are replaced by a
            // ranking of the first-stage snapshot.
            if (resultDevices.Count == 0 || resultDevices.Count > 1)
            {
                if (suitableDevices != null)
                {
                    var distanceList = new List<KeyValuePair<int, IDeviceIdentificationEntry>>();
                    foreach (var device in suitableDevices)
                    {
                        // Distance is how many of the four later checks this entry passes alone,
                        // from 0 to 4; entries that pass none stay out of the ranking.
                        int distance = _CalculateDistance(deviceInfo, device);
                        if (distance > 0)
                        {
                            // Keeps distanceList sorted by descending distance, with ties in
                            // arrival order: the new pair goes after every pair whose key is at
                            // least its own. Example: keys [3, 2] and a new 2 give index 2 and [3,
                            // 2, 2]; a new 3 then gives index 1 and [3, 3, 2, 2].
                            int index = distanceList.Count(x => distance <= x.Key);
                            distanceList.Insert(index, new KeyValuePair<int, IDeviceIdentificationEntry>(distance, device));
                        }
                    }

                    // If no entry scored above zero, resultDevices keeps whatever the strict
                    // filters left, which may be empty.
                    if (distanceList.Count > 0)
                    {
                        resultDevices.Clear();
                        resultDevices.AddRange(distanceList.Select(x => x.Value));
                    }
                }
            }

            List<MatchingDeviceResult> ret = new List<MatchingDeviceResult>();
            foreach (var entry in resultDevices)
            {
                // The recommended value maps to Recommended, unsuitable maps to NotRecommended,
                // and any other value stays Error; both comparisons ignore case.
                ResultRatingEnum ratingEnum = ResultRatingEnum.Error;
                var supportLevel = entry.SupportLevel.Value;
                if (supportLevel.Equals(MatchingDeviceResult.ResultRatingTypeRecommended, StringComparison.InvariantCultureIgnoreCase))
                {
                    ratingEnum = ResultRatingEnum.Recommended;
                }
                else if (supportLevel.Equals("unsuitable", StringComparison.InvariantCultureIgnoreCase))
                {
                    ratingEnum = ResultRatingEnum.NotRecommended;
                }

                // Without partial results, only entries with SupportsFdt1Versions set reach the
                // output; the same rule applies in the second pass below.
                if (returnPartialResults || entry.SupportsFdt1Versions)
                    ret.Add(new MatchingDeviceResultFdt1(ratingEnum, deviceInfo, entry));
            }

            // The remaining snapshot entries are appended unless the output is exactly one
            // NotRecommended result. Example: with one Recommended survivor A from a snapshot of
            // A, B and C, the output becomes A followed by B and C.
            if (ret.Count != 1 || ret[0].ResultRating != ResultRatingEnum.NotRecommended)
            {
                if (suitableDevices != null && suitableDevices.Length > 0)
                {
                    foreach (var entry in suitableDevices)
                    {
                        // Skips snapshot entries already reported in the first pass.
                        if (!resultDevices.Contains(entry))
                        {
                            ResultRatingEnum ratingEnum = ResultRatingEnum.Error;
                            var supportLevel = entry.SupportLevel.Value;
                            if (supportLevel.Equals(MatchingDeviceResult.ResultRatingTypeRecommended, StringComparison.InvariantCultureIgnoreCase))
                            {
                                ratingEnum = ResultRatingEnum.Recommended;
                            }
                            else if (supportLevel.Equals("unsuitable", StringComparison.InvariantCultureIgnoreCase))
                            {
                                // In this pass an unsuitable support level maps to BestMatching
                                // rather than NotRecommended; recommended still maps to
                                // Recommended and anything else to Error.
                                ratingEnum = ResultRatingEnum.BestMatching;
                            }

                            if (returnPartialResults || entry.SupportsFdt1Versions)
                                ret.Add(new MatchingDeviceResultFdt1(ratingEnum, deviceInfo, entry));
                        }
                    }
                }
            }

            if (ret.Count == 0)
            {
                // The placeholder carries the device info but a null entry.
                ret.Add(new MatchingDeviceResultFdt1(ResultRatingEnum.Unsuitable, deviceInfo, null));
            }

            return ret;
        }

        /// <summary>
        /// Removes in place each entry whose declared custom ident values are rejected by
        /// _MatchCustomIdents against the device's custom ident values. Entries without custom
        /// ident attributes or values are kept, and nothing is removed when the device reports no
        /// IdValues. The loop runs over a copy, because removing from the list being enumerated
        /// would throw.
        /// </summary>
        private void MatchStrictCustomIdents(IGeneralDeviceIdentificationInfo deviceInfo, List<IDeviceIdentificationEntry> devices)
        {
            List<IDeviceIdentificationEntry> list = new List<IDeviceIdentificationEntry>(devices);
            if (deviceInfo.IdValues != null)
            {
                ICustomIdentAttributes idValues = deviceInfo.IdValues;
                var customIdValues = idValues.CustomIdentValues;

                foreach (var entry in list)
                {
                    ICustomIdentAttributes customIdentAttributes = entry.CustomIdentAttributes;
                    if (customIdentAttributes != null)
                    {
                        var customConcurrences = customIdentAttributes.CustomIdentValues;
                        // The DTM name is passed along only for log messages.
                        if (customConcurrences != null && !_MatchCustomIdents(customConcurrences, customIdValues, entry.DeviceTypes.DTM.Name))
                        {
                            devices.Remove(entry);
                        }
                    }
                }
            }
            devices.TrimExcess();
        }

        /// <summary>
        /// Appends the entries that fit the device's manufacturer to resultDevices instead of
        /// removing from a list. An entry whose ManufacturerId is null, or whose getter throws
        /// NullReferenceException, is never added.
        /// </summary>
        private void MatchStrictManufacturer(IGeneralDeviceIdentificationInfo deviceInfo, IEnumerable<IDeviceIdentificationEntry> devices, List<IDeviceIdentificationEntry> resultDevices)
        {
            SimpleIdentAttribute deviceInfoManufacturer = deviceInfo.IdManufacturer;

            foreach (var entry in devices)
            {
                IdentAttribute entryManufacturer = null;
                try
                {
                    entryManufacturer = entry.ManufacturerId;
                }
                catch (NullReferenceException)
                {
                    // Workaround: ArgumentNullException: (WRONG) value cannot be null.
                    // Parameter name: source occurs in devices 82080101, 82080621
                }
                if (entryManufacturer != null)
                {
                    try
                    {
                        if (entryManufacturer.Match(deviceInfoManufacturer))
                        {
                            resultDevices.Add(entry);
                            continue;
                        }
                        // A mismatch drops the entry only if the device reports a non-empty
                        // manufacturer value. With an empty or null value, every entry that has a
                        // manufacturer id is accepted.
                        if (!string.IsNullOrEmpty(deviceInfoManufacturer.Value))
                        {
                            continue;
                        }
                        resultDevices.Add(entry);
                    }
                    catch (ArgumentException e)
                    {
                        // A Match error is logged with the DTM name and the attribute name, and
                        // the entry is left out because the Add calls are never reached.
                        string name = entry.DeviceTypes.DTM.Name;
                        string message = string.Format(RuntimeFrameResources.ArgumentExceptionIdentAttribute, name, "IdManufacturer");
                        message += e.Message;
                        LogEvent(LogEventTypeEnum.Error, message);
                    }
                }
            }
            resultDevices.TrimExcess();
        }

        /// <summary>
        /// Removes in place each entry whose DeviceTypeId is null or does not match the device's
        /// IdType, iterating over a snapshot so removal does not disturb the loop. An
        /// ArgumentException from Match is logged and the entry is kept, because Remove is never
        /// reached.
        /// </summary>
        private void MatchStrictDeviceType(IGeneralDeviceIdentificationInfo deviceInfo, List<IDeviceIdentificationEntry> devices)
        {
            List<IDeviceIdentificationEntry> snapshot = new List<IDeviceIdentificationEntry>(devices);
            SimpleIdentAttribute deviceTypeIdent = deviceInfo.IdType;
            foreach (IDeviceIdentificationEntry current in snapshot)
            {
                IdentAttribute deviceTypeId = current.DeviceTypeId;
                try
                {
                    if (deviceTypeId != null && deviceTypeId.Match(deviceTypeIdent))
                    {
                        continue;
                    }
                    devices.Remove(current);
                }
                catch (ArgumentException e)
                {
                    string name = current.DeviceTypes.DTM.Name;

                    string message = string.Format
                        (RuntimeFrameResources.ArgumentExceptionIdentAttribute, name, "DeviceType");

                    message += e.Message;
                    LogEvent(LogEventTypeEnum.Error, message);
                }
            }
            devices.TrimExcess();
        }

        /// <summary>
        /// Same pattern as the device type filter, applied to HardwareRevision against
        /// IdHardwareRevision: null or mismatching entries are removed, and entries whose Match
        /// throws ArgumentException are logged and kept.
        /// </summary>
        private void MatchStrictHardwareRevision(IGeneralDeviceIdentificationInfo deviceInfo, List<IDeviceIdentificationEntry> devices)
        {
            List<IDeviceIdentificationEntry> snapshot = new List<IDeviceIdentificationEntry>(devices);
            SimpleIdentAttribute hardwareRevisionIdent = deviceInfo.IdHardwareRevision;
            foreach (IDeviceIdentificationEntry current in snapshot)
            {
                IdentAttribute hardwareRevision = current.HardwareRevision;
                try
                {
                    if (hardwareRevision != null && hardwareRevision.Match(hardwareRevisionIdent))
                    {
                        continue;
                    }
                    devices.Remove(current);
                }
                catch (ArgumentException e)
                {
                    string name = current.DeviceTypes.DTM.Name;

                    string message = string.Format
                        (RuntimeFrameResources.ArgumentExceptionIdentAttribute, name, "HardwareRevision");

                    message += e.Message;
                    LogEvent(LogEventTypeEnum.Error, message);
                }
            }
            devices.TrimExcess();
        }

        /// <summary>
        /// Same pattern for SoftwareRevision against IdSoftwareRevision: null or mismatching
        /// entries are removed, and throwing ones are logged and kept.
        /// </summary>
        private void MatchStrictSoftwareRevision(IGeneralDeviceIdentificationInfo deviceInfo, List<IDeviceIdentificationEntry> devices)
        {
            List<IDeviceIdentificationEntry> snapshot = new List<IDeviceIdentificationEntry>(devices);
            SimpleIdentAttribute softwareRevisionIdent = deviceInfo.IdSoftwareRevision;
            foreach (IDeviceIdentificationEntry current in snapshot)
            {
                IdentAttribute softwareRevision = current.SoftwareRevision;
                try
                {
                    if (softwareRevision != null && softwareRevision.Match(softwareRevisionIdent))
                    {
                        continue;
                    }
                    devices.Remove(current);
                }
                catch (ArgumentException e)
                {
                    string name = current.DeviceTypes.DTM.Name;

                    string message = string.Format
                        (RuntimeFrameResources.ArgumentExceptionIdentAttribute, name, "SoftwareRevision");

                    message += e.Message;
                    LogEvent(LogEventTypeEnum.Error, message);
                }
            }
            devices.TrimExcess();
        }

        /// <summary>
        /// Same pattern for BusProtocolVersion against IdBusProtocolVersion: null or mismatching
        /// entries are removed, and throwing ones are logged and kept.
        /// </summary>
        private void MatchStrictBusProtocolVersion(IGeneralDeviceIdentificationInfo deviceInfo, List<IDeviceIdentificationEntry> devices)
        {
            List<IDeviceIdentificationEntry> snapshot = new List<IDeviceIdentificationEntry>(devices);
            SimpleIdentAttribute protocolVersionIdent = deviceInfo.IdBusProtocolVersion;
            foreach (IDeviceIdentificationEntry current in snapshot)
            {
                IdentAttribute protocolVersion = current.BusProtocolVersion;
                try
                {
                    if (protocolVersion != null && protocolVersion.Match(protocolVersionIdent))
                    {
                        continue;
                    }
                    devices.Remove(current);
                }
                catch (ArgumentException e)
                {
                    string name = current.DeviceTypes.DTM.Name;

                    string message = string.Format
                        (RuntimeFrameResources.ArgumentExceptionIdentAttribute, name, "BusProtocolVersion");

                    message += e.Message;
                    LogEvent(LogEventTypeEnum.Error, message);
                }
            }
            devices.TrimExcess();
        }

        /// <summary>
        /// Returns true only if every custom ident value reported by the device is accepted by
        /// _MatchCustomIdent against the entry's values, stopping at the first rejection. A null or
        /// empty device collection returns false, which makes MatchStrictCustomIdents drop any
        /// entry that declares custom idents.
        /// </summary>
        private bool _MatchCustomIdents(IEnumerable<CustomIdentValue> concurrences, ICollection<CustomIdentValue> deviceCustoms, string name)
        {
            bool ret = deviceCustoms != null && deviceCustoms.Count > 0;
            if (!ret)
            {
                return false;
            }
            foreach (var deviceEntry in deviceCustoms)
            {
                ret = _MatchCustomIdent(deviceEntry, concurrences, name);
                if (!ret)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Accepts a device value that matches any of the entry's values. After a failed Match, the
        /// value is also accepted at once when it is not a CustomIdentValue, or when no entry value
        /// carries its name. When a same-named entry value exists, the loop goes on, so only a real
        /// match succeeds. Example: a device value named X against entries named Y and Z is
        /// accepted; against a non-matching entry named X, the result is false unless another entry
        /// value matches.
        /// </summary>
        private bool _MatchCustomIdent(IdentAttribute deviceCustom, IEnumerable<CustomIdentValue> concurrences, string name)
        {
            foreach (var customIdentValue in concurrences)
            {
                try
                {
                    if (deviceCustom.Match(customIdentValue))
                    {
                        return true;
                    }

                    //Workaround fuer DTM's (z.B. CIU.DTM), die mehrer CustomIdents (z.B. BDEViu und BDEType) angegeben haben,  vom gleichen Namen. Diese Idents sind als unterschidlich zu betrachten.
                    bool checkRow = true;
                    if (deviceCustom is CustomIdentValue deviceEntry)
                    {
                        foreach (var conCustom in concurrences)
                        {
                            if (deviceEntry.Name.Equals(conCustom.Name))
                            {
                                checkRow = false;
                                break;
                            }
                        }
                    }
                    if (checkRow)
                    {
                        return checkRow;
                    }
                }
                catch (ArgumentException e)
                {
                    // A throwing Match is logged with the entry value's name, and the loop moves
                    // on to the next entry value.
                    string message = string.Format
                        (RuntimeFrameResources.ArgumentExceptionIdentAttribute, name, "CustomIdentAttribute: " + customIdentValue.Name +".");

                    message += e.Message;
                    LogEvent(LogEventTypeEnum.Error, message);
                }
            }
            return false;
        }

        /// <summary>
        /// Reads the named boolean setting through Settings.GetSetting, with true as the second
        /// argument; each strict stage in GetMatches is gated by one of these names.
        /// </summary>
        private bool _IsSettingsStrictMatching(string str)
        {
            return Settings.GetSetting(str, true);
        }

        private static List<IDeviceIdentificationEntry> _GetEntryWithCorrectOrder(List<IDeviceIdentificationEntry> list)
        {
            bool swapped;
            do
            {
                swapped = false;
                for (int i = 1; i < list.Count; i++)
                {
                    IdentAttribute previousProtocolVersion = list[i - 1].BusProtocolVersion;
                    IdentAttribute currentProtocolVersion = list[i].BusProtocolVersion;
                    if ((previousProtocolVersion == null || previousProtocolVersion is RegExpIdentAttribute) && currentProtocolVersion != null && currentProtocolVersion is SimpleIdentAttribute)
                    {
                        swapped = true;
                        list.Insert(i - 1, list[i]);
                        list.RemoveAt(i + 1);
                    }
                }
            }
            while (swapped);
            do
            {
                swapped = false;
                for (int j = 1; j < list.Count; j++)
                {
                    IdentAttribute previousSoftwareRevision = list[j - 1].SoftwareRevision;
                    IdentAttribute currentSoftwareRevision = list[j].SoftwareRevision;
                    if ((previousSoftwareRevision == null || previousSoftwareRevision is RegExpIdentAttribute) && currentSoftwareRevision != null && currentSoftwareRevision is SimpleIdentAttribute)
                    {
                        swapped = true;
                        list.Insert(j - 1, list[j]);
                        list.RemoveAt(j + 1);
                    }
                }
            }
            while (swapped);
            do
            {
                swapped = false;
                for (int k = 1; k < list.Count; k++)
                {
                    IdentAttribute previousHardwareRevision = list[k - 1].HardwareRevision;
                    IdentAttribute currentHardwareRevision = list[k].HardwareRevision;
                    if ((previousHardwareRevision == null || previousHardwareRevision is RegExpIdentAttribute) && currentHardwareRevision != null && currentHardwareRevision is SimpleIdentAttribute)
                    {
                        swapped = true;
                        list.Insert(k - 1, list[k]);
                        list.RemoveAt(k + 1);
                    }
                }
            }
            while (swapped);
            do
            {
                swapped = false;
                for (int l = 1; l < list.Count; l++)
                {
                    IdentAttribute previousDeviceTypeId = list[l - 1].DeviceTypeId;
                    IdentAttribute currentDeviceTypeId = list[l].DeviceTypeId;
                    if ((previousDeviceTypeId == null || previousDeviceTypeId is RegExpIdentAttribute) && currentDeviceTypeId != null && currentDeviceTypeId is SimpleIdentAttribute)
                    {
                        swapped = true;
                        list.Insert(l - 1, list[l]);
                        list.RemoveAt(l + 1);
                    }
                }
            }
            while (swapped);
            do
            {
                swapped = false;
                for (int m = 1; m < list.Count; m++)
                {
                    IdentAttribute previousManufacturerId = list[m - 1].ManufacturerId;
                    IdentAttribute currentManufacturerId = list[m].ManufacturerId;
                    if ((previousManufacturerId == null || previousManufacturerId is RegExpIdentAttribute) && currentManufacturerId != null && currentManufacturerId is SimpleIdentAttribute)
                    {
                        swapped = true;
                        list.Insert(m - 1, list[m]);
                        list.RemoveAt(m + 1);
                    }
                }
            }
            while (swapped);
            return list;
        }

        private static int _CompareIdMatches(IDeviceIdentificationEntry deviceIdentification, IDeviceIdentificationEntry oIdent)
        {
            int comparison = _CompareIdMatches(deviceIdentification.BusProtocolVersion, oIdent.BusProtocolVersion);
            int result;
            if (comparison != 0)
            {
                result = comparison;
            }
            else
            {
                comparison = _CompareIdMatches(deviceIdentification.SoftwareRevision, oIdent.SoftwareRevision);
                if (comparison != 0)
                {
                    result = comparison;
                }
                else
                {
                    comparison = _CompareIdMatches(deviceIdentification.HardwareRevision, oIdent.HardwareRevision);
                    if (comparison != 0)
                    {
                        result = comparison;
                    }
                    else
                    {
                        comparison = _CompareIdMatches(deviceIdentification.DeviceTypeId, oIdent.DeviceTypeId);
                        if (comparison != 0)
                        {
                            result = comparison;
                        }
                        else
                        {
                            comparison = _CompareIdMatches(deviceIdentification.ManufacturerId, oIdent.ManufacturerId);
                            if (comparison != 0)
                            {
                                result = comparison;
                            }
                            else
                            {
                                result = 0;
                            }
                        }
                    }
                }
            }
            return result;
        }

        private static int _CompareIdMatches(IdentAttribute dIdValue, IdentAttribute oIdValue)
        {
            if (dIdValue == null || dIdValue is RegExpIdentAttribute)
            {
                if (oIdValue != null && oIdValue is SimpleIdentAttribute)
                {
                    return 1;
                }
            }
            if (oIdValue == null || oIdValue is RegExpIdentAttribute)
            {
                if (dIdValue != null && dIdValue is SimpleIdentAttribute)
                {
                    return -1;
                }
            }
            return 0;
        }

        /// <summary>
        /// Scores one entry by running the hardware revision, software revision, bus protocol
        /// version and custom ident filters, each on a fresh one-element list, and counting how
        /// often the entry survives; the result runs from 0 to 4. A new list is needed for each
        /// check because every filter removes from the list it gets. Example: hardware and bus
        /// protocol match, software does not, and the entry has no custom idents, so 1 + 0 + 1 + 1
        /// = 3. Entries whose Match throws also count as passes, and each such throw adds a log
        /// event.
        /// </summary>
        private int _CalculateDistance(IGeneralDeviceIdentificationInfo deviceInfo, IDeviceIdentificationEntry devDesc)
        {
            int distance = 0;
            List<IDeviceIdentificationEntry> list = new List<IDeviceIdentificationEntry>
            {
                devDesc
            };
            MatchStrictHardwareRevision(deviceInfo, list);
            if (list.Count > 0)
            {
                distance++;
            }
            list = new List<IDeviceIdentificationEntry>
            {
                devDesc
            };
            MatchStrictSoftwareRevision(deviceInfo, list);
            if (list.Count > 0)
            {
                distance++;
            }
            list = new List<IDeviceIdentificationEntry>
            {
                devDesc
            };
            MatchStrictBusProtocolVersion(deviceInfo, list);
            if (list.Count > 0)
            {
                distance++;
            }
            list = new List<IDeviceIdentificationEntry>
            {
                devDesc
            };
            MatchStrictCustomIdents(deviceInfo, list);
            if (list.Count > 0)
            {
                distance++;
            }
            return distance;
        }
    }
}
