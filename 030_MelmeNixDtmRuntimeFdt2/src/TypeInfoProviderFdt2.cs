/*
 * Describes one FDT2 device or module type for the runtime. It can be built from a catalog entry,
 * from a TypeInfo (optionally taking DTM locator data from an older provider), from an
 * import/export DTM node, or by deserializing stored bytes. Every path puts the TypeInfo and the
 * FDT version string into a small DataContract object. InitWithTypeInfo then copies name, version,
 * vendor, id, date, classifications, protocols, help documents and data set formats into the base
 * TypeInfoProvider. Only that data object is serialized, so DTM reference, type id, init data,
 * root path, UI manifests and StaticFunctionInfo come back empty after TryDeserialize. Only the
 * catalog-entry constructor sets the icon, UI manifests and StaticFunctionInfo.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;

using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;

using MelmeNix.DtmInterop.FdtAdapter;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Persistence.Utilities;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2
{
    internal class TypeInfoProviderFdt2 : TypeInfoProvider, ITypeInfoProviderFdt2
    {
        /// <summary>
        /// Serialized under the short member names i, t and v; renaming them stops previously
        /// stored bytes from being read.
        /// </summary>
        [DataContract]
        private class TypeInfoProviderFdt2Data
        {
            [DataMember(Name = "i")]
            private IconData _deviceIcon;

            [DataMember(Name = "t")]
            public TypeInfo TypeInfo { get; set; }

            [DataMember(Name = "v")]
            public string SupportedFdtVersion { get; set; }

            /// <summary>
            /// The setter wraps the icon in IconData for serialization; the getter returns null
            /// when no icon was ever set.
            /// </summary>
            public Icon DeviceIcon
            {
                get
                {
                    return _deviceIcon?.Icon;
                }

                set
                {
                    _deviceIcon = new IconData(value);
                }
            }
        }

        /// <summary>
        /// Shared by all instances; supplies Serialize with the known types found in the data
        /// object.
        /// </summary>
        private static readonly IKnownTypesAnalyzer KnownTypesAnalyzer = UtilitiesFactory.CreateKnownTypesAnalyzer(false);

        private readonly TypeInfoProviderFdt2Data _data;

        private FdtList<DeviceClassification> _classifications;

        internal TypeInfoProviderFdt2(IDeviceTypeInfoEntry deviceTypeInfoEntry)
            : this()
        {
            // FDTXml is Base64 text holding a serialized TypeInfo.
            TypeInfo typeInfo = GetTypeInfo(deviceTypeInfoEntry);
            FDTVersion supportedFdtVersion = new FDTVersion(deviceTypeInfoEntry.FdtVersion);

            Initialize(typeInfo, supportedFdtVersion);

            // Runs after Initialize, so the catalog date set there replaces the date taken from
            // the TypeInfo.
            ExtraInitWithCatalogEntry(deviceTypeInfoEntry);
        }

        internal TypeInfoProviderFdt2(TypeInfo fdt2TypeInfo, ITypeInfoProviderFdt2 oldProvider = null)
            : this()
        {
            // Defaults to FDT 2 when there is no older provider; with one, its DTM locator data
            // and FDT version are kept and only the type info is replaced.
            FDTVersion fdtVersion = FDTVersion.FdtVersion2;

            if (oldProvider != null)
            {
                DtmRef = oldProvider.DtmRef;
                DtmTypeId = oldProvider.DtmTypeId;
                DtmInitData = oldProvider.DtmInitData;
                DtmRootPath = oldProvider.DtmRootPath;

                fdtVersion = oldProvider.SupportedFDTVersion;
            }

            Initialize(fdt2TypeInfo, fdtVersion);
        }

        /// <summary>
        /// From a DTM of an import/export topology: its active type and the FDT version of its DTM.
        /// </summary>
        internal TypeInfoProviderFdt2(Fdt.Frame.ImportExport.Fdt2DtmNode dtmNode)
            : this()
        {
            if (dtmNode == null)
            {
                throw new ArgumentNullException(nameof(dtmNode));
            }

            // Falls back to FDT 2 when the node has no DtmInfo or no FDT version; DtmRef and
            // DtmTypeId stay unset without DtmInfo.
            FDTVersion fdtVersion = FDTVersion.FdtVersion2;
            if (dtmNode.DtmInfo != null)
            {
                DtmRef = dtmNode.DtmInfo.DtmRef;
                DtmTypeId = dtmNode.DtmInfo.Id;
                if (dtmNode.DtmInfo.FdtVersion != null)
                {
                    fdtVersion = new FDTVersion(dtmNode.DtmInfo.FdtVersion);
                }
            }

            Initialize(dtmNode.ActiveType, fdtVersion);
        }

        internal TypeInfoProviderFdt2()
        {
            _data = new TypeInfoProviderFdt2Data();
        }

        /// <summary>
        /// Used only by TryDeserialize; rebuilds every base-class property from the stored
        /// TypeInfo.
        /// </summary>
        private TypeInfoProviderFdt2(TypeInfoProviderFdt2Data data)
        {
            _data = data;

            InitWithTypeInfo();
        }

        public TypeInfo Fdt2TypeInfo => _data.TypeInfo;

        public DynamicClassReference DtmRef { get; private set; }

        public Guid DtmTypeId { get; private set; }

        public string DtmInitData { get; private set; }

        public string DtmRootPath { get; private set; }

        public ReadOnlyCollection<DtmUiManifest> DtmUiManifests { get; private set; }

        public StaticFunctionInfo StaticFunctionInfo { get; private set; }

        public override Fdt.Dtm.DtmCategory DTMType => DataMapper.MapValue<Fdt.Dtm.DtmCategory>(_data.TypeInfo.DtmCategory);

        /// <summary>
        /// Parsed on each read from the string Initialize produced with ToString.
        /// </summary>
        public override FDTVersion SupportedFDTVersion => FDTVersion.Parse(_data.SupportedFdtVersion);

        public Icon DeviceIcon => _data.DeviceIcon;

        public string Descriptor => Fdt2TypeInfo.Descriptor;

        public FdtList<DeviceClassification> Classifications => _classifications;

        #region ITypeInfoProviderFdt2 Members

        /// <summary>
        /// A reference to the same instance gives 0, and any other type, null included, gives 1.
        /// Otherwise types are ordered by TypeInfo Id, and ties go to the base comparison.
        /// </summary>
        public override int CompareTo(object other)
        {
            if (this == other)
            {
                return 0;
            }

            var compareProvider = other as TypeInfoProviderFdt2;
            if (compareProvider == null)
            {
                return 1;
            }

            int result = Fdt2TypeInfo.Id.CompareTo(compareProvider.Fdt2TypeInfo.Id);
            if (result != 0)
            {
                return result;
            }

            // DTM category is left out since it is redundant with check on Id as the ID contains the DTM category.

            return base.CompareTo(other);
        }

        public byte[] Serialize()
        {
            var serializer = new StandardSerializer();

            // The known types are computed from the current data, so the runtime types inside
            // TypeInfo can be written.
            IReadOnlyCollection<Type> knownTypes = KnownTypesAnalyzer.GetKnownTypes<TypeInfoProviderFdt2Data>(_data);

            return serializer.Serialize(_data, knownTypes);
        }

        #endregion

        /// <summary>
        /// Gives the identifier of a catalog entry without building a provider; its items match
        /// GetIdentifierItems, so both identifiers agree for the same type.
        /// </summary>
        internal static string BuildIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null)
            {
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            }

            return BuildIdentifier(GetIdentifierItemsFromCatalogEntry(deviceTypeInfoEntry));
        }

        internal static TypeInfoProviderFdt2 TryDeserialize(byte[] data)
        {
            var serializer = new StandardSerializer();

            // Returns null instead of throwing when the bytes cannot be read, and this method
            // passes that null on.
            var typeInfoProviderFdt2Data = serializer.TryDeserialize<TypeInfoProviderFdt2Data>(data);

            if (typeInfoProviderFdt2Data == null)
            {
                return null;
            }

            return new TypeInfoProviderFdt2(typeInfoProviderFdt2Data);
        }

        protected override string[] GetIdentifierItems()
        {
            return GetIdentifierItemsFromProvider(this);
        }

        private static string[] GetIdentifierItemsFromProvider(TypeInfoProviderFdt2 provider)
        {
            var identifierItems = new List<string>();
            identifierItems.Add(provider.ID.GuidToString());

            // With version sensitivity on, two revisions of the same type id get different
            // identifiers; without it, they share one.
            if (VersionSensitiveForDeviceType)
            {
                identifierItems.Add(TrimCompareString(provider.Version));
            }

            return identifierItems.ToArray();
        }

        private static string[] GetIdentifierItemsFromCatalogEntry(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            var identifierItems = new List<string>();
            identifierItems.Add(deviceTypeInfoEntry.Id.GuidToString());

            if (VersionSensitiveForDeviceType)
            {
                identifierItems.Add(TrimCompareString(deviceTypeInfoEntry.Version));
            }

            return identifierItems.ToArray();
        }

        private static TypeInfo GetTypeInfo(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            return new StandardSerializer().Deserialize<TypeInfo>(Convert.FromBase64String(deviceTypeInfoEntry.FDTXml));
        }

        private void Initialize(TypeInfo typeInfo, FDTVersion supportedFdtVersion)
        {
            // Must be stored before InitWithTypeInfo, because every Init step reads Fdt2TypeInfo.
            _data.TypeInfo = typeInfo;

            _data.SupportedFdtVersion = supportedFdtVersion.ToString();

            InitWithTypeInfo();
        }

        private void ExtraInitWithCatalogEntry(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            // These casts throw InvalidCastException for catalog entries that are not FDT2
            // entries.
            var deviceTypeInfoEntryFdt2 = (IDeviceTypeInfoEntryFdt2)deviceTypeInfoEntry;

            _data.DeviceIcon = deviceTypeInfoEntry.DeviceIcon;

            IDtmInfoEntryFdt2 dtmInfoEntryFdt2 = (IDtmInfoEntryFdt2)deviceTypeInfoEntry.DTM;

            DtmRef = dtmInfoEntryFdt2.DtmRefFdt2;

            DtmTypeId = dtmInfoEntryFdt2.DtmTypeId;
            DtmInitData = dtmInfoEntryFdt2.DtmInitData;
            DtmRootPath = dtmInfoEntryFdt2.DtmRootPath;

            InitUiManifests(dtmInfoEntryFdt2);

            Date = deviceTypeInfoEntry.Date;

            StaticFunctionInfo = deviceTypeInfoEntryFdt2.StaticFunctionInfoFdt2;
        }

        /// <summary>
        /// A null TypeInfo makes the first line throw NullReferenceException.
        /// </summary>
        private void InitWithTypeInfo()
        {
            Name = Fdt2TypeInfo.ProductName;
            Version = Fdt2TypeInfo.ProductRevision;
            Vendor = Fdt2TypeInfo.ProductManufacturerName;

            ID = Fdt2TypeInfo.Id;

            Date = Fdt2TypeInfo.Date;

            InitClassification();
            InitSupportedProtocols();
            InitRequiredProtocols();
            InitHelpInfos();
            InitDataSetFormats();
        }

        private void InitUiManifests(IDtmInfoEntryFdt2 dtmInfoEntryFdt2)
        {
            var dtmUiManifests = dtmInfoEntryFdt2.UiManifests.Select(um => um.DtmUiManifest).ToList();

            DtmUiManifests = new ReadOnlyCollection<DtmUiManifest>(dtmUiManifests);
        }

        private void InitHelpInfos()
        {
            HelpInfos = GetHelpInfos(Fdt2TypeInfo);
        }

        /// <summary>
        /// Only documents classified as Manual become help entries. A null language or Help becomes
        /// an empty string, while the label and PathOrUrl are used as they are.
        /// </summary>
        private static IHelpInfo[] GetHelpInfos(TypeInfo typeInfo)
        {
            if (typeInfo == null)
            {
                throw new ArgumentNullException(nameof(typeInfo));
            }

            var helpInfos = new List<IHelpInfo>();

            if (typeInfo.Documents != null)
            {
                foreach (Document document in typeInfo.Documents)
                {
                    if (document.Classification == Document.DocumentClassification.Manual)
                    {
                        string language = (document.Language != null) ? document.Language.ToString() : string.Empty;
                        string pathOrUrl = document.Help ?? string.Empty;

                        var helpInfo = new HelpInfo(document.Label, document.PathOrUrl.OriginalString, string.Empty, pathOrUrl, language);

                        helpInfos.Add(helpInfo);
                    }
                }
            }

            return helpInfos.ToArray();
        }

        private void InitSupportedProtocols()
        {
            var busCategories = new List<BusCategory>();

            foreach (BusCategory busCategory in Fdt2TypeInfo.BusCategories)
            {
                if (busCategory.CommunicationType == BusCategory.CategoryType.Supported)
                {
                    // Cloned so changes to SupportedProtocols do not reach the TypeInfo's bus
                    // categories.
                    BusCategory busCategoryCopy = busCategory.Clone();

                    busCategories.Add(busCategoryCopy);
                }
            }

            SupportedProtocols = busCategories.ToBusProtocolCollection();
        }

        private void InitRequiredProtocols()
        {
            var busProtocols = new List<BusProtocol>();

            foreach (BusCategory busCategory in Fdt2TypeInfo.BusCategories)
            {
                if (busCategory.CommunicationType == BusCategory.CategoryType.Required)
                {
                    // Required categories are converted straight to protocols, with no clone step.
                    busProtocols.Add(busCategory.ToBusProtocol());
                }
            }

            RequiredProtocols = busProtocols.AsReadOnly();
        }

        /// <summary>
        /// Takes the used and the supported data set formats of the type info, as copies, so changes to them do not
        /// reach the type info.
        /// </summary>
        private void InitDataSetFormats()
        {
            DatasetFormats formats = Fdt2TypeInfo.DatasetFormats;
            CurrentDataSetFormat = formats?.Used?.Clone();
            var supported = new FdtList<DatasetFormat>();
            if (formats?.Supported != null)
            {
                supported.AddRange(formats.Supported.Where(f => f != null).Select(f => f.Clone()));
            }

            SupportedDataSetFormats = supported;
        }

        private void InitClassification()
        {
            // Devices and modules keep their classifications in differently named properties; any
            // other TypeInfo gets an empty list.
            if (Fdt2TypeInfo is DeviceTypeInfo)
            {
                _classifications = ((DeviceTypeInfo)Fdt2TypeInfo).DeviceClassifications;
            }
            else if (Fdt2TypeInfo is ModuleTypeInfo)
            {
                _classifications = ((ModuleTypeInfo)Fdt2TypeInfo).ModuleClassifications;
            }
            else
            {
                _classifications = new FdtList<DeviceClassification>();
            }
        }

        #region ITypeInfoProvider explicit implementation

        /// <summary>
        /// Explicit members forward to the base-class properties filled by InitWithTypeInfo and
        /// ExtraInitWithCatalogEntry.
        /// </summary>
        string ITypeInfoProvider.Name => Name;

        string ITypeInfoProvider.Version => Version;

        string ITypeInfoProvider.Date => Date;

        string ITypeInfoProvider.Vendor => Vendor;

        Guid ITypeInfoProvider.ID => ID;

        IReadOnlyCollection<BusProtocol> ITypeInfoProvider.SupportedProtocols => SupportedProtocols;

        IReadOnlyCollection<BusProtocol> ITypeInfoProvider.RequiredProtocols => RequiredProtocols;

        IHelpInfo[] ITypeInfoProvider.HelpInfos => HelpInfos;

        DatasetFormat ITypeInfoProvider.CurrentDataSetFormat => CurrentDataSetFormat;

        FdtList<DatasetFormat> ITypeInfoProvider.SupportedDataSetFormats => SupportedDataSetFormats;

        string ITypeInfoProvider.Identifier => Identifier;

        string ITypeInfoProvider.ComparingValue => ComparingValue;

        #endregion
    }
}
