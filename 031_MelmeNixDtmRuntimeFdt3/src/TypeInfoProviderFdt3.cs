/*
 * Describes an FDT 3 device type and the DTM that handles it, built from a catalog entry, from new
 * type info plus an optional earlier provider, or from an import/export DTM node. Each public
 * constructor chains to the private parameterless one, which creates the data object and an empty
 * web UI manifest list. It then calls Initialize, which stores the type info and version text and,
 * through InitWithTypeInfo, fills the inherited name, version, vendor, id, date, protocols, help
 * infos and dataset formats. Serialize writes only the data object, and TryDeserialize reads it
 * back through the private data constructor, which reruns InitWithTypeInfo. Identifiers are the
 * type id plus, when the base is version sensitive, the trimmed version.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;

using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Frame.ImportExport;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Persistence.Utilities;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// The type information of an FDT 3 device type: its FDT 3 TypeInfo and the DTM that handles it (where it is
    /// installed, how it starts, its web user interfaces and static functions).
    /// (Written like the FDT 2 runtime's TypeInfoProviderFdt2, for the constructors and
    /// static members the FDT 3 runtime's files call.)
    /// </summary>
    internal class TypeInfoProviderFdt3 : TypeInfoProvider, ITypeInfoProviderFdt3
    {
        /// <summary>The persisted state (the type info, the FDT version, the DTM's references, the icon).</summary>
        [DataContract]
        private class TypeInfoProviderFdt3Data
        {
            /// <summary>
            /// The data member names are single letters, and renaming any of them stops
            /// TryDeserialize from reading bytes written with the old name.
            /// </summary>
            [DataMember(Name = "t")]
            public TypeInfo TypeInfo { get; set; }

            /// <summary>
            /// Kept as the text FDTVersion.ToString produces, and turned back into a version by
            /// FDTVersion.Parse on each read of SupportedFDTVersion.
            /// </summary>
            [DataMember(Name = "v")]
            public string SupportedFdtVersion { get; set; }

            [DataMember(Name = "d")]
            public Guid DtmTypeId { get; set; }

            [DataMember(Name = "r")]
            public DynamicClassReference DtmRef { get; set; }

            [DataMember(Name = "n")]
            public string DtmInitData { get; set; }

            [DataMember(Name = "p")]
            public string DtmRootPath { get; set; }

            /// <summary>
            /// The bytes Icon.Save writes, or null when the provider has no icon.
            /// </summary>
            [DataMember(Name = "i")]
            public byte[] DeviceIcon { get; set; }
        }

        /// <summary>
        /// One analyzer is shared by all instances; Serialize asks it for the types found in the
        /// data object and hands them to the serializer together with the data.
        /// </summary>
        private static readonly IKnownTypesAnalyzer KnownTypesAnalyzer = UtilitiesFactory.CreateKnownTypesAnalyzer(false);

        private readonly TypeInfoProviderFdt3Data _data;
        /// <summary>
        /// Derived from the type info in InitWithTypeInfo and not persisted, so it is rebuilt after
        /// deserialization.
        /// </summary>
        private FdtList<DeviceClassification> _classifications;
        private Icon _deviceIcon;

        /// <summary>From the catalog entry of a device type (the DTM's references come from its DTM entry).</summary>
        internal TypeInfoProviderFdt3(IDeviceTypeInfoEntry deviceTypeInfoEntry)
            : this()
        {
            if (deviceTypeInfoEntry == null)
            {
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            }

            // FDTXml is Base64 text of a serialized TypeInfo; a malformed value makes
            // Convert.FromBase64String throw a FormatException, which is not caught here.
            TypeInfo typeInfo = new StandardSerializer().Deserialize<TypeInfo>(Convert.FromBase64String(deviceTypeInfoEntry.FDTXml));
            // The catalog's version text is wrapped in an FDTVersion, and Initialize fills every
            // inherited value from the type info before the entry's own values below are applied.
            Initialize(typeInfo, new FDTVersion(deviceTypeInfoEntry.FdtVersion));

            _deviceIcon = deviceTypeInfoEntry.DeviceIcon;
            _data.DeviceIcon = IconToBytes(_deviceIcon);

            // Only an FDT 3 DTM entry supplies the DTM's references and web UI manifests; with any
            // other entry they keep their defaults: an empty Guid, null strings and the empty
            // manifest list from the private constructor.
            var dtmInfoEntryFdt3 = deviceTypeInfoEntry.DTM as IDtmInfoEntryFdt3;
            if (dtmInfoEntryFdt3 != null)
            {
                _data.DtmRef = dtmInfoEntryFdt3.DtmRefFdt3;
                _data.DtmTypeId = dtmInfoEntryFdt3.DtmTypeId;
                _data.DtmInitData = dtmInfoEntryFdt3.DtmInitData;
                _data.DtmRootPath = dtmInfoEntryFdt3.DtmRootPath;
                var webUiManifests = dtmInfoEntryFdt3.WebUiManifests;
                // A null manifest list gives an empty collection, and entries whose
                // DtmWebUiManifest is null are dropped, so three entries with one null yield two
                // manifests.
                DtmWebUiManifests = new ReadOnlyCollection<DtmWebUiManifest>(
                    webUiManifests == null ? new List<DtmWebUiManifest>() : webUiManifests.Select(m => m.DtmWebUiManifest).Where(m => m != null).ToList());
            }

            // The catalog's date wins over the one of the type info.
            Date = deviceTypeInfoEntry.Date;

            var deviceTypeInfoEntryFdt3 = deviceTypeInfoEntry as IDeviceTypeInfoEntryFdt3;
            if (deviceTypeInfoEntryFdt3 != null)
            {
                // Static functions come only from an FDT 3 device type entry; otherwise
                // StaticFunctionInfo stays null.
                StaticFunctionInfo = deviceTypeInfoEntryFdt3.StaticFunctionInfoFdt3;
            }
        }

        /// <summary>
        /// From new type info (e.g. the DTM changed its active type). The DTM's references and the FDT version are
        /// taken over from <paramref name="oldProvider"/> when given; otherwise FDT 3.0 is assumed.
        /// </summary>
        internal TypeInfoProviderFdt3(TypeInfo typeInfo, ITypeInfoProviderFdt3 oldProvider = null)
            : this()
        {
            if (typeInfo == null)
            {
                throw new ArgumentNullException(nameof(typeInfo));
            }

            FDTVersion fdtVersion = Fdt3Version;
            if (oldProvider != null)
            {
                _data.DtmRef = oldProvider.DtmRef;
                _data.DtmTypeId = oldProvider.DtmTypeId;
                _data.DtmInitData = oldProvider.DtmInitData;
                _data.DtmRootPath = oldProvider.DtmRootPath;
                _deviceIcon = oldProvider.DeviceIcon;
                // The icon is taken over as the same object and encoded again, so the persisted
                // bytes match it.
                _data.DeviceIcon = IconToBytes(_deviceIcon);
                StaticFunctionInfo = oldProvider.StaticFunctionInfo;
                if (oldProvider.DtmWebUiManifests != null)
                {
                    // Copied into a new list so that the collection does not follow later changes
                    // to the old provider's; when the old provider has none, the empty list from
                    // the private constructor stays.
                    DtmWebUiManifests = new ReadOnlyCollection<DtmWebUiManifest>(oldProvider.DtmWebUiManifests.ToList());
                }

                // A null version on the old provider keeps 3.0.0.0.
                fdtVersion = oldProvider.SupportedFDTVersion ?? fdtVersion;
            }

            // Initialize runs last, so name, date and the other inherited values come from the new
            // type info, not from the old provider.
            Initialize(typeInfo, fdtVersion);
        }

        /// <summary>From a DTM of an import/export topology (its active type and its DTM info).</summary>
        internal TypeInfoProviderFdt3(Fdt3DtmNode dtmNode)
            : this()
        {
            if (dtmNode == null)
            {
                throw new ArgumentNullException(nameof(dtmNode));
            }

            if (dtmNode.ActiveType == null)
            {
                // A node without an active type is rejected before any field is set.
                throw new ArgumentException("The DTM node has no active type.", nameof(dtmNode));
            }

            FDTVersion fdtVersion = Fdt3Version;
            // A node supplies only the DTM's reference, id and version; init data, root path,
            // icon, static functions and web UI manifests stay empty.
            if (dtmNode.DtmInfo != null)
            {
                _data.DtmRef = dtmNode.DtmInfo.DtmRef;
                _data.DtmTypeId = dtmNode.DtmInfo.Id;
                if (dtmNode.DtmInfo.FdtVersion != null)
                {
                    fdtVersion = new FDTVersion(dtmNode.DtmInfo.FdtVersion);
                }
            }

            Initialize(dtmNode.ActiveType, fdtVersion);
        }

        private TypeInfoProviderFdt3()
        {
            // Because every other constructor chains here, _data and DtmWebUiManifests are never
            // null.
            _data = new TypeInfoProviderFdt3Data();
            DtmWebUiManifests = new ReadOnlyCollection<DtmWebUiManifest>(new List<DtmWebUiManifest>());
        }

        /// <summary>After deserialization (the web UI manifests and static functions are read from the catalog again).</summary>
        private TypeInfoProviderFdt3(TypeInfoProviderFdt3Data data)
            : this()
        {
            // Replaces the empty data object from the chained constructor with the deserialized
            // one.
            _data = data;
            _deviceIcon = BytesToIcon(data.DeviceIcon);
            // InitWithTypeInfo is called instead of Initialize because the version text is already
            // in the data; StaticFunctionInfo stays null and the manifest list stays empty.
            InitWithTypeInfo();
        }

        private static FDTVersion Fdt3Version
        {
            get { return new FDTVersion(3, 0, 0, 0); }
        }

        public TypeInfo Fdt3TypeInfo => _data.TypeInfo;

        public Guid DtmTypeId => _data.DtmTypeId;

        public DynamicClassReference DtmRef => _data.DtmRef;

        public string DtmRootPath => _data.DtmRootPath;

        public string DtmInitData => _data.DtmInitData;

        public StaticFunctionInfo StaticFunctionInfo { get; private set; }

        public IEnumerable<DtmWebUiManifest> DtmWebUiManifests { get; private set; }

        public override DtmCategory DTMType => _data.TypeInfo.DtmCategory;

        /// <summary>
        /// Parsed from the stored text on every read.
        /// </summary>
        public override FDTVersion SupportedFDTVersion => FDTVersion.Parse(_data.SupportedFdtVersion);

        public FdtList<DeviceClassification> Classifications => _classifications;

        public Icon DeviceIcon => _deviceIcon;

        /// <summary>The product name and revision (the FDT 3 type info has no descriptor of its own).</summary>
        public string Descriptor => string.IsNullOrEmpty(Version) ? Name : Name + " " + Version;

        /// <summary>
        /// Orders by type info id first and falls back to the base comparison; any other object,
        /// null included, gives 1, so this provider sorts after it.
        /// </summary>
        public override int CompareTo(object other)
        {
            if (ReferenceEquals(this, other))
            {
                return 0;
            }

            var compareProvider = other as TypeInfoProviderFdt3;
            if (compareProvider == null)
            {
                return 1;
            }

            int result = Fdt3TypeInfo.Id.CompareTo(compareProvider.Fdt3TypeInfo.Id);
            // Equal ids, such as two revisions of one type, are told apart by the base comparison.
            return result != 0 ? result : base.CompareTo(other);
        }

        public byte[] Serialize()
        {
            IReadOnlyCollection<Type> knownTypes = KnownTypesAnalyzer.GetKnownTypes<TypeInfoProviderFdt3Data>(_data);
            return new StandardSerializer().Serialize(_data, knownTypes);
        }

        /// <summary>
        /// Follows the same pattern as GetIdentifierItems, using the entry's id and version, so a
        /// catalog entry can get an identifier without a provider being built.
        /// </summary>
        internal static string BuildIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            if (deviceTypeInfoEntry == null)
            {
                throw new ArgumentNullException(nameof(deviceTypeInfoEntry));
            }

            var identifierItems = new List<string> { GuidConverter.GuidToString(deviceTypeInfoEntry.Id) };
            // With version sensitivity on, the trimmed version is a second item, so two revisions
            // of one type get different identifiers.
            if (VersionSensitiveForDeviceType)
            {
                identifierItems.Add(TrimCompareString(deviceTypeInfoEntry.Version));
            }

            return BuildIdentifier(identifierItems.ToArray());
        }

        /// <summary>Null instead of an exception when the bytes are no FDT 3 type info provider.</summary>
        internal static TypeInfoProviderFdt3 TryDeserialize(byte[] data, IBaseAspects baseAspects)
        {
            try
            {
                // Without base aspects, no type resolver is passed to the deserializer.
                var providerData = new StandardSerializer().Deserialize<TypeInfoProviderFdt3Data>(
                    data, baseAspects == null ? null : UtilitiesFdt3Factory.CreateTypeResolver(baseAspects));
                // Data without type info is treated like unreadable data and gives null.
                return providerData == null || providerData.TypeInfo == null ? null : new TypeInfoProviderFdt3(providerData);
            }
            catch (Exception ex) when (ex is SerializationException || ex is InvalidCastException || ex is System.Xml.XmlException || ex is TypeLoadException || ex is IOException)
            {
                // Only these read failures become null; any other exception still propagates to
                // the caller.
                return null;
            }
        }

        protected override string[] GetIdentifierItems()
        {
            var identifierItems = new List<string> { GuidConverter.GuidToString(ID) };
            if (VersionSensitiveForDeviceType)
            {
                identifierItems.Add(TrimCompareString(Version));
            }

            return identifierItems.ToArray();
        }

        private void Initialize(TypeInfo typeInfo, FDTVersion supportedFdtVersion)
        {
            _data.TypeInfo = typeInfo;
            // Kept as text; SupportedFDTVersion parses it back.
            _data.SupportedFdtVersion = supportedFdtVersion.ToString();
            InitWithTypeInfo();
        }

        private void InitWithTypeInfo()
        {
            TypeInfo typeInfo = _data.TypeInfo;
            Name = typeInfo.ProductName;
            // A missing revision or manufacturer becomes an empty string, so Descriptor then gives
            // the name alone; the product name is not defaulted.
            Version = typeInfo.ProductRevision ?? string.Empty;
            Vendor = typeInfo.ProductManufacturerName ?? string.Empty;
            ID = typeInfo.Id;
            Date = typeInfo.Date;

            var deviceTypeInfo = typeInfo as DeviceTypeInfo;
            var moduleTypeInfo = typeInfo as ModuleTypeInfo;
            // Device classifications are tried first, then module classifications, then an empty
            // list, so _classifications is never null after this step.
            _classifications = (deviceTypeInfo != null ? deviceTypeInfo.DeviceClassifications : null)
                ?? (moduleTypeInfo != null ? moduleTypeInfo.ModuleClassifications : null)
                ?? new FdtList<DeviceClassification>();

            IEnumerable<BusCategory> busCategories = typeInfo.BusCategories ?? new FdtList<BusCategory>();
            // Supported and bus protocol categories both count as supported and are cloned,
            // required ones are taken as they are, and null categories or any other type are left
            // out of both collections.
            SupportedProtocols = busCategories
                .Where(c => c != null && (c.CommunicationType == BusCategory.CategoryType.Supported || c.CommunicationType == BusCategory.CategoryType.BusProtocol))
                .Select(c => c.Clone()).ToBusProtocolCollection();
            RequiredProtocols = busCategories
                .Where(c => c != null && c.CommunicationType == BusCategory.CategoryType.Required)
                .ToBusProtocolCollection();

            HelpInfos = GetHelpInfos(typeInfo);

            // Without dataset formats, the current and supported formats keep the values the base
            // already holds.
            if (typeInfo.DatasetFormats != null)
            {
                CurrentDataSetFormat = typeInfo.DatasetFormats.Used;
                SupportedDataSetFormats = typeInfo.DatasetFormats.Supported;
            }
        }

        private static IHelpInfo[] GetHelpInfos(TypeInfo typeInfo)
        {
            var helpInfos = new List<IHelpInfo>();
            if (typeInfo.Documents != null)
            {
                foreach (Document document in typeInfo.Documents)
                {
                    // Only manuals that have a path or URL become help infos; a manual without a
                    // path, or a document of another classification, is skipped.
                    if (document != null && document.Classification == Document.DocumentClassification.Manual && document.PathOrUrl != null)
                    {
                        string language = document.Language != null ? document.Language.ToString() : string.Empty;
                        // The URI's original text is passed on unchanged, a missing help text
                        // becomes empty, and a missing language becomes an empty string.
                        helpInfos.Add(new HelpInfo(document.Label, document.PathOrUrl.OriginalString, string.Empty, document.Help ?? string.Empty, language));
                    }
                }
            }

            return helpInfos.ToArray();
        }

        /// <summary>
        /// A null icon gives null bytes, so the persisted data carries no icon.
        /// </summary>
        private static byte[] IconToBytes(Icon icon)
        {
            if (icon == null)
            {
                return null;
            }

            using (var stream = new MemoryStream())
            {
                icon.Save(stream);
                return stream.ToArray();
            }
        }

        private static Icon BytesToIcon(byte[] bytes)
        {
            try
            {
                // An ArgumentException from GetIcon gives a provider without an icon instead of a
                // failed deserialization.
                return Fdt3DatatypeHelper.GetIcon(bytes);
            }
            catch (ArgumentException)
            {
                return null;
            }
        }

        #region ITypeInfoProvider explicit implementation

        /// <summary>
        /// The explicit interface members forward to the inherited values set in InitWithTypeInfo.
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
