/*
 * Holds a device's engineering data in stream item wrappers and restores it from a byte array. The
 * data covers the DTM id, parameter tag, bus addresses, type info providers, a child tag map,
 * active protocols and FDT1 bus nodes. Most property setters compare the incoming value with the
 * stored one and call OnDataChanged only when something differs. Deserialize accepts two layouts.
 * One begins with an int and is read through a lazily built StreamItemGroup over the six version 1
 * items. The other begins with a header string and is read field by field, with optional version 2
 * and 3 blocks; Serialize only throws.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Network;
using MmSoftware.BinarySerialization;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;
using MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders;
using RuntimeFrame.Interfaces;

namespace MelmeNix.Runtime.Persistence.Version310
{
    public sealed class DtmEngineeringData : EngineeringDataBase
    {
        private readonly SafeStreamValue<string> _dtmId;
        private readonly SafeStreamValue<string> _xmlParameterTag;
        private readonly StreamItemSerializer<BusAddressItem> _deviceBusAddress;
        private readonly DirectStreamList<AddressInfo> _fdt2BusAddresses;
        private readonly TypeInfoHolder _deviceTypeInfo;
        /// <summary>
        /// Stores the child tag map flattened: even indexes hold keys and odd indexes hold the
        /// value for the key just before it.
        /// </summary>
        private readonly ValueSerializer<Guid> _childTagMap;
        private readonly DirectStreamList<BusCategory> _activeProtocols;
        private readonly ValueSerializer<string> _fdt1BusInformationNodes;
        /// <summary>
        /// Holds the provider that was current before DeviceTypeInfo was first replaced, or the one
        /// read from a version 3 block; each type info getter falls back to the other holder when
        /// its own is empty.
        /// </summary>
        private readonly TypeInfoHolder _originalDeviceTypeInfo;
        /// <summary>
        /// Built on first use in Deserialize, and only for streams that begin with an int; it stays
        /// null otherwise.
        /// </summary>
        private StreamItemGroup _serializer;

        public DtmEngineeringData()
        {
            _dtmId = new SafeStreamValue<string>();
            _xmlParameterTag = new SafeStreamValue<string>();
            _deviceBusAddress = new StreamItemSerializer<BusAddressItem>();
            _fdt2BusAddresses = new DirectStreamList<AddressInfo>();
            _deviceTypeInfo = new TypeInfoHolder();
            _childTagMap = new ValueSerializer<Guid>();
            _activeProtocols = new DirectStreamList<BusCategory>();
            _fdt1BusInformationNodes = new ValueSerializer<string>();
            _originalDeviceTypeInfo = new TypeInfoHolder();
            new StreamItemGroup("OEMStreamContainerVersion", GetStreamItems());
            // Edits made through the Fdt2BusAddresses list reach this object only through this
            // subscription.
            _fdt2BusAddresses.Changed += FdtAddressList_CollectionChanged;
        }

        public string DtmId
        {
            get
            {
                return _dtmId.GetValue();
            }
            set
            {
                // Equal strings, including two nulls, leave the value as it is and raise no
                // change; XmlParameterTag follows the same rule.
                if (_dtmId.GetValue() == value) return;
                _dtmId.SetValue(value);
                OnDataChanged("DtmId");
            }
        }

        public string XmlParameterTag
        {
            get
            {
                return _xmlParameterTag.GetValue();
            }
            set
            {
                if (_xmlParameterTag.GetValue() == value) return;
                _xmlParameterTag.SetValue(value);
                OnDataChanged("XmlParameterTag");
            }
        }

        public BusAddress[] DeviceBusAddress
        {
            get
            {
                // Each call converts the stored items into new BusAddress objects, so changing the
                // returned array or its elements does not alter the stored data.
                return _deviceBusAddress.Select(a => a.ToBusAddress()).ToArray();
            }
            set
            {
                // Addresses count as unchanged only when the counts match and, position by
                // position, the active flag, address string and bus information XML all match.
                // Example: stored [A,B] against new [B,A] is a change, because order counts. A
                // null value leaves equals false, so SetItems is called with null and a change is
                // raised.
                bool equals = false;
                if (value != null)
                {
                    equals = _deviceBusAddress.Count == value.Count();
                    if (equals)
                    {
                        for (int i = 0; i < _deviceBusAddress.Count; i++)
                        {
                            var address = value.ElementAt(i);
                            var currentAddress = _deviceBusAddress[i];

                            equals = address.IsActiveBusAddress.Equals(currentAddress.GetIsActiveBusAddress()) &&
                                string.Equals(address.BusAddressString, currentAddress.GetBusAddressString()) &&
                                string.Equals(address.BusInformationXml, currentAddress.GetBusInformationXml());

                            if (!equals)
                                break;
                        }
                    }
                }

                if (equals)
                    return;

                var items = value?.Select(a =>
                {
                    return new BusAddressItem(a);
                });

                _deviceBusAddress.SetItems(items);

                OnDataChanged("DeviceBusAddress");
            }
        }

        public IList<AddressInfo> Fdt2BusAddresses { get { return _fdt2BusAddresses; } }

        /// <summary>
        /// Reads from the current holder only, without the fallback to the original provider that
        /// DeviceTypeInfo uses; FdtVersion does the same.
        /// </summary>
        public DtmCategory DtmCategory { get { return _deviceTypeInfo.GetDtmCategory(); } }
        public FDTVersion FdtVersion { get { return _deviceTypeInfo.GetFdtVersion(); } }

        public TypeInfoProvider DeviceTypeInfo
        {
            get
            {
                // While no current provider is set, the original one stands in.
                return _deviceTypeInfo.GetTypeInfoProvider() == null?
                    _originalDeviceTypeInfo.GetTypeInfoProvider() : _deviceTypeInfo.GetTypeInfoProvider();
            }
            set
            {
                TypeInfoProvider current = _deviceTypeInfo.GetTypeInfoProvider();

                // When the provider compares equal, an Fdt2 provider is stored again only if its
                // DtmRef differs, and no change is raised in either case.
                if (current == value)
                {
                    if (current is Fdt2TypeInfoProvider && value is Fdt2TypeInfoProvider)
                    {
                        if (((Fdt2TypeInfoProvider)current).DtmRef != ((Fdt2TypeInfoProvider)value).DtmRef)
                        {
                            _deviceTypeInfo.SetTypeInfoProvider(value);
                        }
                    }
                    return;
                }

                // Keeps the first replaced provider as the original. Example: with P1 current and
                // no original, setting P2 stores P1 as the original. Setting P3 afterwards leaves
                // the original at P1 and makes P3 current.
                if (_originalDeviceTypeInfo.GetTypeInfoProvider() == null)
                {
                    _originalDeviceTypeInfo.SetTypeInfoProvider(_deviceTypeInfo.GetTypeInfoProvider());
                }
                _deviceTypeInfo.SetTypeInfoProvider(value);
                OnDataChanged("DeviceTypeInfo");
            }
        }

        public TypeInfoProvider OriginalDeviceTypeInfo
        {
            get
            {
                // Mirrors DeviceTypeInfo: while no original is set, the current provider is
                // returned.
                return _originalDeviceTypeInfo.GetTypeInfoProvider() == null?
                    _deviceTypeInfo.GetTypeInfoProvider() : _originalDeviceTypeInfo.GetTypeInfoProvider();
            }
            set
            {
                TypeInfoProvider current = _originalDeviceTypeInfo.GetTypeInfoProvider();

                if (current == value)
                {
                    if (current is Fdt2TypeInfoProvider && value is Fdt2TypeInfoProvider)
                    {
                        if (((Fdt2TypeInfoProvider)current).DtmRef != ((Fdt2TypeInfoProvider)value).DtmRef)
                        {
                            _originalDeviceTypeInfo.SetTypeInfoProvider(value);
                        }
                    }
                    return;
                }

                _originalDeviceTypeInfo.SetTypeInfoProvider(value);
                OnDataChanged("OriginalDeviceTypeInfo");
            }
        }

        public IEnumerable<KeyValuePair<Guid, Guid>> ChildTagMap
        {
            get
            {
                // Pairs consecutive entries of the flat list back into key/value pairs sorted by
                // key. Example: stored [k2, v2, k1, v1] yields {k1: v1, k2: v2}. SortedList.Add
                // throws ArgumentException if the same key appears twice.
                SortedList<Guid, Guid> childTagMap =
                    new SortedList<Guid, Guid>();

                for (int i = 0; i < _childTagMap.Count; i += 2)
                    childTagMap.Add(_childTagMap[i], _childTagMap[i + 1]);

                return childTagMap;
            }
            set
            {
                // Rebuilds the flat list without comparing it to the current content and without
                // raising a change; null leaves the map empty.
                _childTagMap.Clear();
                if (value != null)
                {
                    foreach (var item in value)
                    {
                        _childTagMap.Add(item.Key);
                        _childTagMap.Add(item.Value);
                    }
                }
            }
        }

        public IEnumerable<BusCategory> ActiveProtocols
        {
            get
            {
                return _activeProtocols;
            }
            set
            {
                // Protocols count as unchanged only when the counts match and every position has
                // equal CommunicationType, ProtocolId and ProtocolName. Value must not be null,
                // since Count() is called on it directly.
                bool endsWith = _activeProtocols.Count == value.Count();
                if (endsWith)
                {
                    for (int i = 0; i < _activeProtocols.Count; i++)
                    {
                        BusCategory newInfo = value.ElementAt(i);
                        BusCategory existingInfo = _activeProtocols[i];

                        endsWith = newInfo.CommunicationType.Equals(existingInfo.CommunicationType) &&
                            newInfo.ProtocolId.Equals(existingInfo.ProtocolId) &&
                            newInfo.ProtocolName.Equals(existingInfo.ProtocolName);

                        if (!endsWith)
                            break;
                    }
                }

                if (endsWith)
                    return;

                _activeProtocols.Clear();
                _activeProtocols.AddRange(value);
                OnDataChanged("ActiveProtocols");
            }
        }

        public IEnumerable<string> Fdt1BusInformationNodes
        {
            get
            {
                return _fdt1BusInformationNodes;
            }
            set
            {
                // Here order is ignored: the counts must match and each stored node must be
                // contained in the new value. Example: stored ['x','y'] against new ['y','x']
                // returns early without a change.
                bool endsWith = _fdt1BusInformationNodes.Count == value.Count();
                if (endsWith)
                {
                    foreach (string xml in _fdt1BusInformationNodes)
                    {
                        endsWith = value.Contains(xml);
                        if (!endsWith)
                            break;
                    }
                }

                if (endsWith)
                    return;

                _fdt1BusInformationNodes.Clear();
                _fdt1BusInformationNodes.AddRange(value);
                OnDataChanged("Fdt1BusInformationNodes");
            }
        }
        public byte[] Serialize()
        {
            // deprecated
            throw new InvalidOperationException("Do not use this method, instead use RuntimePersistenceHelper.SaveEngineeringData.");
        }

        public void Deserialize(byte[] data)
        {
            // Delegates to the overload below with a default TypeBindingPolicy.
            Deserialize(data, new TypeBindingPolicy());
        }

        public void Deserialize(byte[] data, TypeBindingPolicy bindingPolicy)
        {
            using (var dataStream = new MemoryStream(data))
            {
                MmBinaryFormatter formatter = new MmBinaryFormatter();

                // Before anything is read, types are admitted to the formatter's white list. They
                // come from the assembly that defines FdtDatatype and from the Fdt.Datatypes
                // assembly, which is listed by both its short and its full name.
                formatter.TypeWhiteList.AddTrustedAssembly(typeof(Fdt.FdtDatatype<>).Assembly.FullName, true, true);
#pragma warning disable FDT0001 // FDT datatypes must be versioned
                formatter.TypeWhiteList.AddTrustedAssembly("Fdt.Datatypes", true, true);
#pragma warning restore FDT0001 // FDT datatypes must be versioned
                formatter.TypeWhiteList.AddTrustedAssembly("Fdt.Datatypes, Version=2.0.0.0, Culture=neutral, PublicKeyToken=3d203dbc3f735519", true, true);

                // The first value read decides the layout. An int selects the versioned stream
                // group and the header string selects the field-by-field layout; anything else
                // raises NotSupportedException.
                var value = formatter.Deserialize(dataStream);

                if (value is int)
                {
                    if (_serializer == null)
                        _serializer = new StreamItemGroup("OEMStreamContainerVersion", GetStreamItems());

                    int streamVersion;
                    // TryReadVersion works on the whole byte array, not on the stream already
                    // advanced by one value. A version above the group's maximum is refused before
                    // any field is loaded, so the object keeps its state.
                    if (!_serializer.TryReadVersion(data, bindingPolicy, out streamVersion))
                    {
                        throw new EngineeringDataReadException(null, "The engineering data could not be read.");
                    }

                    if (streamVersion > _serializer.GetMaxVersion())
                    {
                        string message = string.Format("The engineering data cannot be read as it has a higher version. The latest supported version ist {0} while the actual version is {1}.", _serializer.GetMaxVersion(), streamVersion);
                        throw new EngineeringDataReadException(null, message);
                    }

                    // Only the six items listed in GetStreamItems are loaded here, so the active
                    // protocols, FDT1 nodes and original type info keep their current values. The
                    // return also leaves before the null-entry pass at the end of the method.
                    _serializer.DeserializeFromBytes(data, bindingPolicy);
                    return;
                }
                else if (! (value is string && "OEMStreamContainerVersion".Equals(value.ToString()) ) )
                {
                    throw new NotSupportedException(string.Format("After the string {0}, the value string was expected. Instead the following value was read: {1}." ,
                        "OEMStreamContainerVersion" , value));
                }

                // Read the version. Keep in mind, the fields of this class are written by the order of the fields in the class.
                // The read must occur in exactly the same order.
                var version = (int)formatter.Deserialize(dataStream);
                // Any number other than 1 ends reading with EngineeringDataReadException before a
                // field is loaded.
                if (version != 1)
                {
                    string message = string.Format("The engineering data cannot be read as it has a higher version. The latest supported version ist {0} while the actual version is {1}.", 1, version);
                    throw new EngineeringDataReadException(null, message);
                }

                _dtmId.Deserialize(formatter, dataStream, bindingPolicy);
                _xmlParameterTag.Deserialize(formatter, dataStream, bindingPolicy);
                _deviceBusAddress.Deserialize(formatter, dataStream, bindingPolicy);
                _fdt2BusAddresses.Deserialize(formatter, dataStream, bindingPolicy);
                _deviceTypeInfo.Deserialize(formatter, dataStream, bindingPolicy);
                _childTagMap.Deserialize(formatter, dataStream, bindingPolicy);

                // Another block is read only when at least two bytes remain after the version 1
                // fields; otherwise the data is taken as version 1. Example: with Position 100 and
                // Length 101 the else branch runs.
                if (dataStream.Position < dataStream.Length - 1)
                {
                    version = (int)formatter.Deserialize(dataStream);
                    if (version != 2)
                    {
                        string message = string.Format("The engineering data cannot be read as it has a higher version. The latest supported version ist {0} while the actual version is {1}.", 2, version);
                        throw new EngineeringDataReadException(null, message);
                    }

                    _activeProtocols.Deserialize(formatter, dataStream, bindingPolicy);
                    _fdt1BusInformationNodes.Deserialize(formatter, dataStream, bindingPolicy);
                }
                else
                {
                    // For version 1 data the protocol list is emptied and one FDT1 node is built
                    // from the first bus address with non-empty bus information XML. Example:
                    // '<Bus/>' becomes '<InformationNode><TAG
                    // tag=""><Bus/></TAG></InformationNode>'. With no such address the node list
                    // stays empty.
                    _activeProtocols.Clear();
                    _fdt1BusInformationNodes.Clear();

                    BusAddressItem deviceBusData = _deviceBusAddress.FirstOrDefault(a => !string.IsNullOrEmpty(a.GetBusInformationXml()));
                    if (deviceBusData != null)
                    {
                        StringBuilder sb = new StringBuilder();
                        sb.Append("<InformationNode><TAG tag=\"\">");
                        sb.Append(deviceBusData.GetBusInformationXml());
                        sb.Append("</TAG></InformationNode>");
                        _fdt1BusInformationNodes.Add(sb.ToString());
                    }
                }

                // The same remaining-length test guards the version 3 block, which holds the
                // original type info.
                if (dataStream.Position < dataStream.Length - 1)
                {
                    version = (int)formatter.Deserialize(dataStream);
                    if (version != 3)
                    {
                        string message = string.Format("The engineering data cannot be read as it has a higher version. The latest supported version ist {0} while the actual version is {1}.", 3, version);
                        throw new EngineeringDataReadException(null, message);
                    }

                    _originalDeviceTypeInfo.Deserialize(formatter, dataStream, bindingPolicy);
                }
                else
                {
                    // Without a version 3 block, the original provider is set to the one just
                    // read, so both type info getters return the same provider.
                    _originalDeviceTypeInfo.SetTypeInfoProvider(_deviceTypeInfo.GetTypeInfoProvider());
                }
            }

            // Reached only on the header-string path; it removes null entries left in the FDT2
            // address list.
            RemoveNullReferenceEntries();
        }

        /// <summary>
        /// Lists the six items handed to the StreamItemGroup, each tagged with version 1. The three
        /// fields read from the later header-string blocks are not among them.
        /// </summary>
        private IEnumerable<VersionedItem> GetStreamItems()
        {
            return new List<VersionedItem>
            {
                new VersionedItem(_dtmId, 1),
                new VersionedItem(_xmlParameterTag, 1),
                new VersionedItem(_deviceBusAddress, 1),
                // FDT 2 addresses
                new VersionedItem(_fdt2BusAddresses, 1)
                , new VersionedItem(_deviceTypeInfo, 1),
                new VersionedItem(_childTagMap, 1)
            };
        }
        private void RemoveNullReferenceEntries()
        {
            // Iterates from the end, so RemoveAt does not shift entries that have not been checked
            // yet.
            for (int i = _fdt2BusAddresses.Count -1; i >= 0 ; i--)
            {
                if (_fdt2BusAddresses[i] is null)
                {
                    _fdt2BusAddresses.RemoveAt(i);
                }
            }
        }

        private void FdtAddressList_CollectionChanged()
        {
            // Reports the change under the name 'FdtAddresses', not under the property name
            // Fdt2BusAddresses.
            OnDataChanged("FdtAddresses");
        }

        #region class BusAddressItem
        /// <summary>
        /// Stream wrapper for one bus address. It holds the bus information XML, the address string
        /// and the active flag, and converts to and from BusAddress.
        /// </summary>
        private sealed class BusAddressItem : IStreamItem
        {
            private string _busInformationXml;
            private string _busAddressString;
            private bool _isActiveBusAddress;

            public BusAddressItem()
            {
            }

            public BusAddressItem(BusAddress deviceBusData)
            {
                SetBusInformationXml(deviceBusData.BusInformationXml);
                SetBusAddressString(deviceBusData.BusAddressString);
                SetIsActiveBusAddress(deviceBusData.IsActiveBusAddress);
            }

            public event Action Changed;
            public event Action Loaded;

            public string GetBusInformationXml()
            {
                return _busInformationXml;
            }

            public void SetBusInformationXml(string value)
            {
                _busInformationXml = value;
            }

            public string GetBusAddressString()
            {
                return _busAddressString;
            }

            public void SetBusAddressString(string value)
            {
                _busAddressString = value;
            }

            public bool GetIsActiveBusAddress()
            {
                return _isActiveBusAddress;
            }

            public void SetIsActiveBusAddress(bool value)
            {
                _isActiveBusAddress = value;
            }

            public BusAddress ToBusAddress()
            {
                var data = new BusAddress(GetBusInformationXml(), GetBusAddressString())
                {
                    IsActiveBusAddress = GetIsActiveBusAddress()
                };
                return data;
            }

            /// <summary>
            /// Writes the three values in the order XML, address string, active flag. Deserialize
            /// reads them back in the same order, so the two methods must change together.
            /// </summary>
            public void Serialize(System.Runtime.Serialization.IFormatter formatter, System.IO.Stream stream)
            {
                formatter.Serialize(stream, GetBusInformationXml());
                formatter.Serialize(stream, GetBusAddressString());
                formatter.Serialize(stream, GetIsActiveBusAddress());
            }

            public void Deserialize(System.Runtime.Serialization.IFormatter formatter, System.IO.Stream stream)
            {
                // Delegates to the overload below with a default TypeBindingPolicy, which that
                // overload does not use.
                Deserialize(formatter, stream, new TypeBindingPolicy());
            }

            public void Deserialize(System.Runtime.Serialization.IFormatter formatter, System.IO.Stream stream,
                TypeBindingPolicy policy)
            {
                SetBusInformationXml((string)formatter.Deserialize(stream));
                SetBusAddressString((string)formatter.Deserialize(stream));
                SetIsActiveBusAddress((bool)formatter.Deserialize(stream));

                // Loaded is raised only after all three values are set; Changed is raised only
                // through RaiseChanged.
                FireLoaded();
            }

            public void RaiseChanged()
            {
                // Copying the delegate first keeps a handler removed on another thread from
                // nulling it between the check and the call.
                var tmp = Changed;
                if (tmp != null) tmp();

            }
            private void FireLoaded()
            {
                var tmp = Loaded;
                if (tmp != null) tmp();
            }
        }
        #endregion

    }
}
