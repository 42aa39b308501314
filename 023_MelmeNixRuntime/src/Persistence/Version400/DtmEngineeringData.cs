/*
 * Holds a DTM instance's engineering data as ten stream items that one StreamItemGroup, marked
 * with the signature "DtmEngineeringData", writes and reads; every item is at version 1. The
 * public properties translate between runtime types and the stored shapes: string triples for FDT
 * 1.2 bus addresses, a flat guid list for tag pairs, and id/name string pairs for protocols.
 * Setters raise DataChanged with the property's name, and the two tracking address lists raise it
 * through their own Changed events. Deserialize reads the current format directly, or falls back
 * to the 3.1.0 and then the 3.0.0 readers and converts their data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm.Network;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.BackwardCompatible;

namespace MelmeNix.Runtime.Persistence.Version400
{
    /// <summary>
    /// Engineering data of a DTM instance (format 4.0.0: the 3.1.0 stream format, with the device type
    /// information of any FDT version and bus addresses of FDT 3 DTMs).
    /// </summary>
    internal sealed class DtmEngineeringData
    {
        private const string Signature = "DtmEngineeringData";

        private readonly SafeStreamValue<string> dtmId = new SafeStreamValue<string>();
        private readonly SafeStreamValue<string> xmlParameterTag = new SafeStreamValue<string>();
        private readonly ValueSerializer<string[]> busAddressesFdt1 = new ValueSerializer<string[]>();
        private readonly TrackingChangeList<AddressInfo> busAddressesFdt2 = new TrackingChangeList<AddressInfo>();
        private readonly TrackingChangeList<AddressInfo> busAddressesFdt3 = new TrackingChangeList<AddressInfo>();
        private readonly TypeInfoProviderItem deviceTypeInfo = new TypeInfoProviderItem();
        private readonly TypeInfoProviderItem originalDeviceTypeInfo = new TypeInfoProviderItem();
        private readonly ValueSerializer<Guid> childTagMap = new ValueSerializer<Guid>();
        private readonly ValueSerializer<string[]> activeProtocols = new ValueSerializer<string[]>();
        private readonly ValueSerializer<string> fdt1BusInformationNodes = new ValueSerializer<string>();
        private readonly StreamItemGroup group;

        public DtmEngineeringData()
        {
            // The item order here matches the order of the fields above, and the group is built
            // once so that Serialize and Deserialize work on the same field instances.
            group = new StreamItemGroup(Signature, new[]
            {
                new VersionedItem(dtmId, 1),
                new VersionedItem(xmlParameterTag, 1),
                new VersionedItem(busAddressesFdt1, 1),
                new VersionedItem(busAddressesFdt2, 1),
                new VersionedItem(busAddressesFdt3, 1),
                new VersionedItem(deviceTypeInfo, 1),
                new VersionedItem(originalDeviceTypeInfo, 1),
                new VersionedItem(childTagMap, 1),
                new VersionedItem(activeProtocols, 1),
                new VersionedItem(fdt1BusInformationNodes, 1)
            });
            // The FDT 2 and FDT 3 lists are handed out as live objects with no setter, so their
            // changes only reach DataChanged through these forwarders.
            busAddressesFdt2.Changed += () => OnDataChanged("BusAddressesFdt2");
            busAddressesFdt3.Changed += () => OnDataChanged("BusAddressesFdt3");
        }

        public event DataChangedEventHandler DataChanged;

        public string DtmId
        {
            get { return dtmId.GetValue(); }
            // SetString raises DataChanged only when the new value differs from the stored one.
            set { SetString(dtmId, value, "DtmId"); }
        }

        public string XmlParameterTag
        {
            get { return xmlParameterTag.GetValue(); }
            set { SetString(xmlParameterTag, value, "XmlParameterTag"); }
        }

        /// <summary>Bus addresses of an FDT 1.2 DTM (null when there are none).</summary>
        public BusAddress[] BusAddressesFdt1
        {
            get
            {
                // An empty list reads as null, so setting an empty array and reading it back gives
                // null, not an empty array.
                if (busAddressesFdt1.Count == 0)
                {
                    return null;
                }

                // Each stored entry is a string triple; the first two go to the constructor in
                // stored order, and the third sets IsActiveBusAddress only when it equals "True"
                // exactly.
                return busAddressesFdt1.Select(a => new BusAddress(a[0], a[1]) { IsActiveBusAddress = a[2] == bool.TrueString }).ToArray();
            }

            set
            {
                // A null element is stored as two empty strings and "False", so every triple has
                // the three entries the getter indexes. DataChanged is raised even when the value
                // is unchanged.
                busAddressesFdt1.SetItems(value == null ? null : value.Select(a => a == null
                    ? new[] { string.Empty, string.Empty, bool.FalseString }
                    : new[] { a.BusInformationXml, a.BusAddressString, a.IsActiveBusAddress.ToString() }));
                OnDataChanged("BusAddressesFdt1");
            }
        }

        public ITrackingChangeList<AddressInfo> BusAddressesFdt2
        {
            get { return busAddressesFdt2; }
        }

        public ITrackingChangeList<AddressInfo> BusAddressesFdt3
        {
            get { return busAddressesFdt3; }
        }

        public ITypeInfoProvider DeviceTypeInfo
        {
            get
            {
                return deviceTypeInfo.Value;
            }

            set
            {
                deviceTypeInfo.Value = value;
                OnDataChanged("DeviceTypeInfo");
            }
        }

        public ITypeInfoProvider OriginalDeviceTypeInfo
        {
            get
            {
                return originalDeviceTypeInfo.Value;
            }

            set
            {
                originalDeviceTypeInfo.Value = value;
                OnDataChanged("OriginalDeviceTypeInfo");
            }
        }

        /// <summary>
        /// This and FdtVersion read through DeviceTypeInfo, so they throw a NullReferenceException
        /// while no device type information is set.
        /// </summary>
        public Fdt.Dtm.DtmCategory DtmCategory
        {
            get { return DeviceTypeInfo.DTMType; }
        }

        public FDTVersion FdtVersion
        {
            get { return DeviceTypeInfo.SupportedFDTVersion; }
        }

        /// <summary>Pairs of system tags (old, new) of child DTMs of a copied DTM; null when there are none.</summary>
        public IEnumerable<KeyValuePair<Guid, Guid>> ChildTagMap
        {
            get
            {
                if (childTagMap.Count == 0)
                {
                    return null;
                }

                var pairs = new List<KeyValuePair<Guid, Guid>>();
                // The flat list holds old and new tags alternately; with an odd count the last
                // guid is skipped, e.g. Count 5 gives the pairs (0,1) and (2,3).
                for (int i = 0; i + 1 < childTagMap.Count; i += 2)
                {
                    pairs.Add(new KeyValuePair<Guid, Guid>(childTagMap[i], childTagMap[i + 1]));
                }

                return pairs;
            }

            set
            {
                // Each pair is flattened key first, so two pairs become four guids in the order
                // old, new, old, new.
                childTagMap.SetItems(value == null ? null : value.SelectMany(p => new[] { p.Key, p.Value }));
                OnDataChanged("ChildTagMap");
            }
        }

        public IReadOnlyCollection<BusProtocol> ActiveProtocols
        {
            get
            {
                // Each entry is a guid string and a name; new Guid parses the text that
                // ProtocolId.ToString wrote. An empty list gives an empty collection here, not
                // null as for the bus addresses and tag map.
                return activeProtocols.Select(p => new BusProtocol(new Guid(p[0]), p[1])).ToList().AsReadOnly();
            }

            set
            {
                activeProtocols.SetItems(value == null ? null : value.Select(p => new[] { p.ProtocolId.ToString(), p.Name }));
                OnDataChanged("ActiveProtocols");
            }
        }

        public IEnumerable<string> Fdt1BusInformationXmlNodes
        {
            get
            {
                // ToList hands out a copy, so callers must assign the property again to store
                // changes.
                return fdt1BusInformationNodes.ToList();
            }

            set
            {
                fdt1BusInformationNodes.SetItems(value);
                OnDataChanged("Fdt1BusInformationXmlNodes");
            }
        }

        public byte[] Serialize()
        {
            return group.SerializeToBytes();
        }

        /// <summary>
        /// Reads engineering data; the device type information is read back through the runtime factory that the
        /// container holds.
        /// </summary>
        public static DtmEngineeringData Deserialize(byte[] data, IIocContainer iocContainer)
        {
            // Data without the current signature is tried as 3.1.0 first. A disabled FDT runtime
            // is rethrown so that it is not hidden by a 3.0.0 attempt; any other failure passes
            // the 3.1.0 error on, and that error is rethrown if 3.0.0 reading fails as well.
            if (!StreamItemGroup.MatchesSignature(data, Signature, new TypeBindingPolicy()))
            {
                try
                {
                    return FromVersion310(data, iocContainer);
                }
                catch (Exceptions.FdtVersionDisabledException)
                {
                    throw;
                }
                catch (Exception readError)
                {
                    return FromVersion300(data, iocContainer, readError);
                }
            }

            var engineeringData = new DtmEngineeringData();
            var runtimeFactory = iocContainer.Resolve<IRuntimeFactory>(false);
            // Both type information items need the factory before the group is read, because they
            // throw when a stored provider has no factory to rebuild it.
            engineeringData.deviceTypeInfo.RuntimeFactory = runtimeFactory;
            engineeringData.originalDeviceTypeInfo.RuntimeFactory = runtimeFactory;
            engineeringData.group.DeserializeFromBytes(data, new TypeBindingPolicy());
            return engineeringData;
        }

        /// <summary>
        /// Engineering data of an older project (format 3.1.0, read by 035's reader). The device type information
        /// of that format is made into the runtime's by the FDT version runtime it belongs to (FDT 1.2 or FDT 2);
        /// when that runtime is not there, the data cannot be read.
        /// </summary>
        private static DtmEngineeringData FromVersion310(byte[] data, IIocContainer iocContainer)
        {
            var old = new Version310.DtmEngineeringData();
            old.Deserialize(data);

            // The fields are filled directly and so raise no events. busAddressesFdt3 stays empty
            // because the 3.1.0 data has no FDT 3 addresses.
            var converted = new DtmEngineeringData();
            converted.dtmId.SetValue(old.DtmId);
            converted.xmlParameterTag.SetValue(old.XmlParameterTag);
            converted.BusAddressesFdt1 = old.DeviceBusAddress;
            converted.busAddressesFdt2.SetItems(old.Fdt2BusAddresses ?? new List<AddressInfo>());
            // A null or unrecognised device type information makes ConvertTypeInfo throw
            // NotSupportedException, while a null original type information stays null.
            converted.deviceTypeInfo.Value = ConvertTypeInfo(old.DeviceTypeInfo, iocContainer);
            converted.originalDeviceTypeInfo.Value = old.OriginalDeviceTypeInfo == null ? null : ConvertTypeInfo(old.OriginalDeviceTypeInfo, iocContainer);
            converted.ChildTagMap = old.ChildTagMap;
            // Each 3.1.0 bus category becomes a protocol with the same id and name, and a null
            // list gives an empty collection.
            converted.ActiveProtocols = (old.ActiveProtocols ?? Enumerable.Empty<BusCategory>())
                .Select(category => new BusProtocol(category.ProtocolId, category.Name)).ToList().AsReadOnly();
            converted.Fdt1BusInformationXmlNodes = old.Fdt1BusInformationNodes;
            return converted;
        }

        /// <summary>Engineering data of format 3.0.0 (read by the core's Version300 reader).</summary>
        private static DtmEngineeringData FromVersion300(byte[] data, IIocContainer iocContainer, Exception readError)
        {
            var old = new Version300.DtmEngineeringData();
            try
            {
                old.Deserialize(data);
            }
            catch (Exception)
            {
                throw readError;
            }

            // From 3.0.0 data only the id, tag, addresses and device type information are taken;
            // the other items stay empty.
            var converted = new DtmEngineeringData();
            converted.dtmId.SetValue(old.DtmId);
            converted.xmlParameterTag.SetValue(old.XmlParameterTag);
            converted.BusAddressesFdt1 = old.DeviceBusAddress;
            converted.busAddressesFdt2.SetItems(old.AddressInfoList ?? new List<AddressInfo>());
            // When the provider is neither of the two known types, the device type information
            // stays null instead of throwing.
            if (old.DeviceTypeInfo is Version300.TypeInfoProviders.Fdt2TypeInfoProvider fdt2)
            {
                converted.deviceTypeInfo.Value = FromFdt2TypeInfo(fdt2.TypeInfo, iocContainer);
            }
            else if (old.DeviceTypeInfo is Version300.TypeInfoProviders.Fdt12XTypeInfoProvider fdt1)
            {
                converted.deviceTypeInfo.Value = FromFdt1TypeInfo(fdt1.DtmType, fdt1.DtmProgId, fdt1.XmlDeviceTypeInfo, fdt1.SupportedFdtVersion, iocContainer);
            }

            return converted;
        }

        private static ITypeInfoProvider FromFdt2TypeInfo(Fdt.Dtm.TypeInfo typeInfo, IIocContainer iocContainer)
        {
            // Registration is checked first so that an absent FDT 2 runtime surfaces as
            // FdtVersionDisabledException carrying major version 2, which Deserialize lets through
            // to its caller.
            if (!iocContainer.IsRegistered<IDtmRuntimeFactoryFdt2>())
            {
                throw new Exceptions.FdtVersionDisabledException(null, "The FDT 2 runtime is needed to read this DTM's data.", 2);
            }

            return iocContainer.Resolve<IDtmRuntimeFactoryFdt2>(true).CreateTypeInfoProvider(typeInfo);
        }

        private static ITypeInfoProvider FromFdt1TypeInfo(Fdt.Dtm.DtmCategory category, string progId, string xml, FDTVersion version, IIocContainer iocContainer)
        {
            if (!iocContainer.IsRegistered<IDtmRuntimeFactoryFdt1>())
            {
                // As for FDT 2, but the exception carries major version 1.
                throw new Exceptions.FdtVersionDisabledException(null, "The FDT 1.2 runtime is needed to read this DTM's data.", 1);
            }

            return iocContainer.Resolve<IDtmRuntimeFactoryFdt1>(true).CreateTypeInfoProvider(category, progId, xml, version);
        }

        private static ITypeInfoProvider ConvertTypeInfo(Version310.TypeInfoProviders.TypeInfoProvider typeInfo, IIocContainer iocContainer)
        {
            if (typeInfo is Version310.TypeInfoProviders.Fdt2TypeInfoProvider fdt2)
            {
                return FromFdt2TypeInfo(fdt2.Fdt2TypeInfo, iocContainer);
            }

            if (typeInfo is Version310.TypeInfoProviders.Fdt12xTypeInfoProvider fdt1)
            {
                return FromFdt1TypeInfo(fdt1.DTMType, fdt1.DtmProgId, fdt1.XmlDeviceTypeInfo, fdt1.SupportedFDTVersion, iocContainer);
            }

            throw new NotSupportedException("Not supported type " + (typeInfo == null ? "null" : typeInfo.GetType().FullName));
        }

        private void SetString(SafeStreamValue<string> item, string value, string name)
        {
            // String equality compares contents, so setting the same text again, or null over
            // null, raises no event.
            if (item.GetValue() == value)
            {
                return;
            }

            item.SetValue(value);
            OnDataChanged(name);
        }

        private void OnDataChanged(string name)
        {
            // The sender is this instance and the argument is the property name that changed.
            DataChanged?.Invoke(this, name);
        }
    }
}
