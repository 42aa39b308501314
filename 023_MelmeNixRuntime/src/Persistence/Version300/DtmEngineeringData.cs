/*
 * Holds one DTM's engineering data as read back from a formatter stream: identifier, XML parameter
 * tag, category, bus addresses, FDT2 address infos, FDT version and device type information.
 * Deserialize reads these values in a fixed order. Around the bus address and FDT version reads it
 * switches in a surrogate selector, then restores the caller's selector before
 * TypeInfoProvider.Create reads the rest of the stream. The setters report changes through
 * OnDataChanged under a name per property, and setting DeviceTypeInfo also updates Type and
 * FdtVersion. Serialize always throws, so instances are only ever filled from stored data.
 */
namespace MelmeNix.Runtime.Persistence.Version300
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Runtime.Serialization;
    using Fdt.Dtm;
    using Fdt.Dtm.Network;
    using MelmeNix.Runtime.Persistence.Version310.TypeBinders;
    using MelmeNix.Runtime.Persistence.Version300.TypeInfoProviders;
    using MelmeNix.Runtime.Resources;
    using MelmeNix.Runtime.Exceptions;

    internal sealed class DtmEngineeringData : EngineeringDataBase
    {
        private string _dtmId;
        private string _xmlParameterTag;
        private BusAddress[] _deviceBusAddress;
        private DtmCategory _type;
        private FDTVersion _fdtVersion;
        private TypeInfoProvider _deviceTypeInfo;

        /// <summary>
        /// The list starts empty so callers can add entries without a null check; Deserialize
        /// replaces it with a new list.
        /// </summary>
        public DtmEngineeringData()       
        {
            AddressInfoList = new List<AddressInfo>();
        }

        public string DtmId
        {
            get
            {
                return _dtmId;
            }

            set
            {
                // Assigning an equal string returns early, so no change is raised; a real change
                // is reported under the name "ID".
                if (_dtmId == value)
                {
                    return;
                }

                _dtmId = value;
                OnDataChanged("ID");
            }
        }

        public string XmlParameterTag
        {
            get
            {
                return _xmlParameterTag;
            }

            set
            {
                if (_xmlParameterTag == value)
                {
                    return;
                }

                _xmlParameterTag = value;
                OnDataChanged("XmlParameterTag");
            }
        }

        public BusAddress[] DeviceBusAddress
        {
            get
            {
                return _deviceBusAddress;
            }

            set
            {
                // Unlike the other setters there is no equality check, so every assignment raises
                // a change, even one with the same array.
                _deviceBusAddress = value;
                OnDataChanged("DeviceBusAddress");                
            }
        }

        public List<AddressInfo> AddressInfoList { get; set; }

        public DtmCategory Type
        {
            get
            {
                return _type;
            }

            set
            {
                if (_type == value)
                {
                    return;
                }

                _type = value;
                OnDataChanged("Type");
            }
        }

        public FDTVersion FdtVersion
        {
            get
            {
                return _fdtVersion;
            }

            set
            {
                if (_fdtVersion == value)
                {
                    return;
                }

                _fdtVersion = value;
                OnDataChanged("FdtVersion");
            }
        }

        public TypeInfoProvider DeviceTypeInfo
        {
            get
            {
                return _deviceTypeInfo;
            }

            set
            {
                // The comparison is by reference, so a distinct but equal provider still counts as
                // a change.
                if (object.ReferenceEquals(_deviceTypeInfo, value))
                {
                    return;
                }

                _deviceTypeInfo = value;

                // A null provider leaves Type and FdtVersion as they were. Otherwise both are
                // copied from it, each raising its own change before "DeviceTypeInfo" is raised.
                if (_deviceTypeInfo != null)
                {
                    Type = _deviceTypeInfo.DtmType;
                    FdtVersion = _deviceTypeInfo.SupportedFdtVersion;
                }

                OnDataChanged("DeviceTypeInfo");
            }
        }

        protected override void Serialize(IFormatter formatter, Stream stream)
        {
            throw new InvalidOperationException("Only Deserialize is supported.");
        }

        protected override void Deserialize(IFormatter formatter, Stream stream)
        {
            // The stream begins with a version stamp; values up to 5 are accepted and anything
            // higher is rejected before other fields are read.
            var version = (int)formatter.Deserialize(stream);
            if (version > 5)
            {
                var message = string.Format(
                                            CultureInfo.InvariantCulture,
                                            PersistenceResources.WrongDTMEngineeringVersion,
                                            2,
                                            version);
                throw new EngineeringDataReadException(null, message);
            }

            // These reads must follow the order in which the fields were written; reordering them
            // would cast the wrong values.
            DtmId = (string)formatter.Deserialize(stream);
            XmlParameterTag = (string)formatter.Deserialize(stream);
            Type = (DtmCategory)formatter.Deserialize(stream);
            
            // The surrogate applies only to BusAddress here. The caller's selector is saved so it
            // can be put back after the address reads.
            var surrogateSelector = new SurrogateSelector();
            surrogateSelector.AddSurrogate(typeof(BusAddress), formatter.Context, new ObfuscationDeserializationHelper());
            var prevSurrogateSelector = formatter.SurrogateSelector;
            formatter.SurrogateSelector = surrogateSelector;
            DeviceBusAddress = (BusAddress[])formatter.Deserialize(stream);
            formatter.Binder = new AssemblyVersionIndependentDeserializationBinder();            
            
            // Data older than EngineeringDataWithFDT2Support holds no count, so the list stays
            // empty; for example, a stream whose count reads 2 yields two AddressInfo entries.
            var count = version >= PersistentDtmItemEngineeringDataVersion.EngineeringDataWithFDT2Support ? (int)formatter.Deserialize(stream) : 0;
            AddressInfoList = new List<AddressInfo>(count);
            for (var i = 0; i < count; i++)
            {
                var addressInfo = DeserializeAddressInfo(formatter, stream);
                AddressInfoList.Add(addressInfo);
            }

            formatter.SurrogateSelector = prevSurrogateSelector;

            // moved this after address availability since we might create
            // communication for dtms first.
            surrogateSelector.AddSurrogate(typeof(FDTVersion), formatter.Context, new ObfuscationDeserializationHelper());
            // The same selector instance now holds surrogates for both BusAddress and FDTVersion.
            // The saved value is the caller's selector again, since it was restored just above.
            prevSurrogateSelector = formatter.SurrogateSelector;
            formatter.SurrogateSelector = surrogateSelector;
            // Versions below EngineeringDataWithFdtVersion hold no FDT version, so null is passed
            // on.
            var inFdtVersion = version >= PersistentDtmItemEngineeringDataVersion.EngineeringDataWithFdtVersion ? (FDTVersion)formatter.Deserialize(stream) : null;

            // EDD1.2 DTMs may have been serialized with an empty version, and data older than the
            // FDT version field holds none.
            FdtVersion = EnsureFdtVersionValid(inFdtVersion);

            formatter.Binder = new AssemblyVersionIndependentDeserializationBinder();
            formatter.SurrogateSelector = prevSurrogateSelector;
            // The provider reads the remaining data using the caller's selector and the
            // version-independent binder. A non-null result overwrites Type and FdtVersion through
            // the DeviceTypeInfo setter.
            DeviceTypeInfo = TypeInfoProvider.Create(FdtVersion, formatter, stream);                      
        }

        private static AddressInfo DeserializeAddressInfo(IFormatter formatter, Stream stream)
        {
            // Each AddressInfo is stored as its list of known types followed by a byte array,
            // which DataContractSerializer reads back using those types.
            var knownTypes = (IEnumerable<Type>)formatter.Deserialize(stream);
            using (var memoryStream = new MemoryStream((byte[])formatter.Deserialize(stream)))
            {
                var serializer = new DataContractSerializer(typeof(AddressInfo), knownTypes);
                var addressInfo = (AddressInfo)serializer.ReadObject(memoryStream);
                return addressInfo;
            }
        }

        /// <summary>
        /// Returns the given version unchanged unless it is null or has major 0; for example, a
        /// stored 0.0 version becomes FdtVersion12.
        /// </summary>
        private FDTVersion EnsureFdtVersionValid(FDTVersion fdtVersion)
        {
            if (fdtVersion == null || fdtVersion.Major == 0)
            {
                // it is assumed that 1.2 EDD DTM containers were using FDT 1.2 and had got the version incorrect.
                return FDTVersion.FdtVersion12;
            }

            return fdtVersion;
        }
    }
}
