/*
 * Wraps an FDT 2.0 TypeInfo as a type info provider whose persisted state is three stream values
 * grouped under one named container item. Building from a TypeInfo sets these values directly.
 * Loading from bytes deserializes the container and normalizes the stored FDT version. Both paths
 * then run HandleDeserialized, which copies name, revision, vendor, id and date into the base
 * properties and derives classifications, protocols and help infos from the TypeInfo. Comparison
 * orders by TypeInfo id first and then by the base comparing string, while Serialize always
 * throws.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using System.Text;
using Fdt;
using Fdt.Dtm;
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime.Persistence.Version310.Internal;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;
using MelmeNix.Runtime.BackwardCompatible;

namespace MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders
{
    using HelpInfo = MelmeNix.Runtime.Persistence.Version310.Internal.HelpInfo;
    /// <summary>
    /// Represents the <see cref="MelmeNix.Runtime.Persistence.Version310"/> type information wrapping FDT 2.0 native 
    /// <see cref="TypeInfo">FDT2.0 native type info</see>.
    /// </summary>
    public partial class Fdt2TypeInfoProvider : TypeInfoProvider
    {
        /// <summary>
        /// Holds the persisted TypeInfo; Fdt2TypeInfo, DTMType and every Handle method read through
        /// it.
        /// </summary>
        private readonly StreamItemValue<TypeInfo> typeInfo;
        /// <summary>
        /// Kept as a string in the stream; SupportedFDTVersion parses it on every read.
        /// </summary>
        private readonly SafeStreamValue<string> supportedfdtVersion;
        private readonly SafeStreamValue<Icon> deviceIcon;
        /// <summary>
        /// Groups the three values; Load deserializes through it, and its resource name is the
        /// signature that CouldDeserialize matches.
        /// </summary>
        private readonly StreamItemGroup containerItem;
        /// <summary>
        /// Not persisted: HandleClassfications rebuilds it after every load or set.
        /// </summary>
        private FdtList<DeviceClassification> fdt2DeviceClassifications;

        /// <summary>
        /// Chains to the parameterless constructor first so the stream values and the container
        /// exist before SetFdt2TypeInfo writes to them. With an original provider, its DTM
        /// reference data and supported FDT version carry over, so only the TypeInfo is replaced.
        /// Without one, the version defaults to FdtVersion2.
        /// </summary>
        internal Fdt2TypeInfoProvider(TypeInfo fdt2TypeInfo, Fdt2TypeInfoProvider originalTypeInfoProvider = null)
            : this()
        {            
            FDTVersion supportedFdtVersion = FDTVersion.FdtVersion2;
            if (originalTypeInfoProvider != null)
            {
                this.DtmRef = originalTypeInfoProvider.DtmRef;
                this.DtmTypeId = originalTypeInfoProvider.DtmTypeId;
                this.DtmInitData = originalTypeInfoProvider.DtmInitData;
                this.DtmRootPath = originalTypeInfoProvider.DtmRootPath;
                supportedFdtVersion = originalTypeInfoProvider.SupportedFDTVersion;
            }

            this.SetFdt2TypeInfo(fdt2TypeInfo, supportedFdtVersion);
        }

        /// <summary>
        /// Used by Deserialize before Load; such an instance holds no type info until Load fills
        /// the values, so members that read Fdt2TypeInfo should not be used before then.
        /// </summary>
        internal Fdt2TypeInfoProvider()
        {
            this.supportedfdtVersion = new SafeStreamValue<string>();
            this.typeInfo = new StreamItemValue<TypeInfo>();
            this.deviceIcon = new SafeStreamValue<Icon>();
            // The group name must stay the same resource string that CouldDeserialize checks, or
            // saved data stops being recognised.
            this.containerItem = new StreamItemGroup(StringResources.GetString(732792417), this.CreateChildItems());
        }

        /// <summary>
        /// Gets the <see cref="TypeInfo">FDT2.0 native type info</see> instance to provide necessary information
        /// for <see cref="MelmeNix.Runtime.Persistence.Version310"/> representing.
        /// </summary>
        public TypeInfo Fdt2TypeInfo
        {
            get { return this.typeInfo.GetValue(); }
        }

        /// <summary>
        /// Gets the <see cref="DynamicClassReference">reference</see> of the DTM.
        /// If this is a 1.0/1.1/1.2x version DTM, this property will always return null.
        /// </summary>
        public DynamicClassReference DtmRef { get; private set; }

        /// <summary>
        /// Gets the ID of the DTM.
        /// If this is a 1.0/1.1/1.2x version DTM, the property will always return <see cref="System.Guid.Empty"/>.
        /// </summary>
        public Guid DtmTypeId { get; private set; }

        /// <summary>
        /// Gets the returned init data from the DTM.
        /// If this is a 1.0/1.1/1.2x version DTM, the property will always return null.
        /// </summary>        
        public string DtmInitData { get; private set; }

        /// <summary>
        /// Gets the returned root work path of the DTM.
        /// If this is a 1.0/1.1/1.2x version DTM, the property will always return null.
        /// </summary>
        public string DtmRootPath { get; private set; }

        /// <summary>
        /// Gets the DeviceType reference information.
        /// </summary>
        public ReadOnlyCollection<DtmUiManifest> DtmUiManifests { get; private set; }

        /// <summary>
        /// Gets the static function information of the DTM.
        /// </summary>
        public StaticFunctionInfo StaticFunctionInfo { get; private set; }

        /// <summary>
        /// Gets the type of the DTM.
        /// </summary>
        public override DtmCategory DTMType
        {
            get { return this.typeInfo.GetValue().DtmCategory; }
        }

        /// <summary>
        /// Gets the supported FDT version of the DTM.
        /// </summary>
        public override FDTVersion SupportedFDTVersion
        {
            // The stored string has already passed CheckStoredFdtVersion when it came through
            // Load.
            get { return FDTVersion.Parse(this.supportedfdtVersion.GetValue()); }
        }

        /// <summary>
        /// Gets the device icon of the DTM.
        /// </summary>
        public override Icon DeviceIcon
        {
            get { return this.deviceIcon.GetValue(); }
        }

        /// <summary>
        /// Gets/sets classifications of the DTM.
        /// </summary>
        public override FdtList<DeviceClassification> Classifications
        {
            get { return this.fdt2DeviceClassifications; }
            protected set { this.fdt2DeviceClassifications = value; }
        }

        /// <summary>
        /// Gets/sets Fdt1.2x device type variant informations.
        /// </summary>
        /// <remarks>Will be null for Fdt2 or 1.0/1.1.</remarks>
        public override Fdt12XDeviceTypeVariant[] Fdt12XDeviceTypeVariants { get; protected set; }

        /// <summary>
        /// Uses a default policy, whose CheckPublicKeyToken is false, so unsigned assemblies in the
        /// data are accepted.
        /// </summary>
        public static bool CouldDeserialize(byte[] data)
        {
            return CouldDeserialize(data, new TypeBindingPolicy());
        }

        public static bool CouldDeserialize(byte[] data, TypeBindingPolicy bindingPolicy)
        {
            return StreamItemGroup.MatchesSignature(data, StringResources.GetString(732792417), bindingPolicy);
        }

        /// <summary>
        /// A null or non-FDT2 argument fails the cast and returns 1, so this provider sorts after
        /// it. Matching ids fall through to the base comparison. For example, two providers with
        /// the same Id but product names "Valve" and "valve " compare equal there, because the base
        /// trims, upper-cases and compares ignoring case.
        /// </summary>
        public override int CompareTo(object other)
        {
            if (ReferenceEquals(this, other))
            {
                return 0;
            }

            var casted = other as Fdt2TypeInfoProvider;

            if (casted == null)
            {
                return 1;
            }

            var idCompareResult = this.Fdt2TypeInfo.Id.CompareTo(casted.Fdt2TypeInfo.Id);
            if (idCompareResult != 0)
            {
                return idCompareResult;
            }

            return base.CompareTo(other);
        }

        /// <summary>
        /// Always throws InvalidOperationException, so code that calls the base Serialize must not
        /// be handed an FDT 2 provider.
        /// </summary>
        public override byte[] Serialize()
        {
            throw new InvalidOperationException("DevicType2ProviderBase does not support to serialize as a DevicType1 based provider.");
        }

        /// <summary>
        /// The order matters: the container must be filled before the version is normalized, and
        /// the TypeInfo must be present before HandleDeserialized reads it.
        /// </summary>
        internal void Load(byte[] data, TypeBindingPolicy bindingPolicy)
        {
            this.containerItem.DeserializeFromBytes(data, bindingPolicy);
            // A blank version, or one starting with "99.99", is replaced by the resource default,
            // so SupportedFDTVersion parses a stored value.
            this.supportedfdtVersion.SetValue(this.CheckStoredFdtVersion(this.supportedfdtVersion.GetValue()));
            this.HandleDeserialized();
        }

        protected override string[] GetIdentifierItems()
        {
            return GetIdentifierItems(this);
        }

        /// <summary>
        /// Builds the ID string, then adds the trimmed, upper-cased Version while the static
        /// include flag is set. The base static constructor turns that flag on, so " 1.2a " adds
        /// "1.2A". The base class joins the parts with a resource separator.
        /// </summary>
        private static string[] GetIdentifierItems(Fdt2TypeInfoProvider value)
        {
            var identifierParts = new List<string>();
            identifierParts.Add(GuidConverter.GuidToString(value.ID));
            if (IsVersionIncluded())
            {
                identifierParts.Add(TrimCompareString(value.Version));
            }

            return identifierParts.ToArray();
        }

        /// <summary>
        /// Each value is wrapped with the item number 1; the list order is the order the container
        /// receives them.
        /// </summary>
        private IEnumerable<VersionedItem> CreateChildItems()
        {
            return new List<VersionedItem>
                   {
                       new VersionedItem(this.typeInfo, 1),
                       new VersionedItem(this.supportedfdtVersion, 1),                       
                       new VersionedItem(this.deviceIcon, 1),
                   };
        }

        /// <summary>
        /// Mirrors Load for an in-memory TypeInfo, but skips CheckStoredFdtVersion because the
        /// version comes from an FDTVersion and not from stored text.
        /// </summary>
        private void SetFdt2TypeInfo(TypeInfo value, FDTVersion supportedfdtVersion)
        {
            this.typeInfo.SetValue(value);
            this.supportedfdtVersion.SetValue(supportedfdtVersion.ToString());
            this.HandleDeserialized();
        }

        /// <summary>
        /// Uses an ordinal prefix test: "" or "99.99.1" returns the resource default, while "2.0"
        /// is returned unchanged.
        /// </summary>
        private string CheckStoredFdtVersion(string item)
        {            
            if (string.IsNullOrWhiteSpace(item) || item.StartsWith("99.99", StringComparison.Ordinal))
            {
                return StringResources.GetString(732792589);
            }
            return item;
        }

        /// <summary>
        /// The base class caches Identifier and the comparing string on their first read, so values
        /// set here after such a read do not refresh those caches.
        /// </summary>
        private void HandleDeserialized()
        {
            this.Name = this.Fdt2TypeInfo.ProductName;
            this.Version = this.Fdt2TypeInfo.ProductRevision;            
            this.Vendor = this.Fdt2TypeInfo.ProductManufacturerName;
            this.ID = this.Fdt2TypeInfo.Id;
            this.Date = this.Fdt2TypeInfo.Date;

            this.HandleClassfications();
            this.HandleSupportedProtocols();
            this.HandleRequiredProtocols();
            this.HandleFunctionProvider();
            this.HandleHelpInfos();
            this.HandleDataSetFormats();
        }

        private void HandleHelpInfos()
        {
            this.HelpInfos = HelpInfo.GetHelpInfos(this.Fdt2TypeInfo);
        }

        /// <summary>
        /// Keeps only entries whose CommunicationType is Protocol and stores the Clone result of
        /// each. An empty BusCategories gives an empty array, not null.
        /// </summary>
        private void HandleSupportedProtocols()
        {
            var supportedProtocols = new List<BusCategory>();
            foreach (var busCategory in this.Fdt2TypeInfo.BusCategories)
            {
                if (busCategory.CommunicationType == BusCategory.CategoryType.Protocol)
                {
                    var clonedBusCategory = busCategory.Clone();
                    supportedProtocols.Add(clonedBusCategory);
                }
            }

            this.SupportedProtocols = supportedProtocols.ToArray();
        }

        /// <summary>
        /// Same filter as HandleSupportedProtocols but for AssignedProtocol; an entry of any other
        /// type lands in neither array.
        /// </summary>
        private void HandleRequiredProtocols()
        {
            var requiredProtocols = new List<BusCategory>();
            foreach (var busCategory in this.Fdt2TypeInfo.BusCategories)
            {
                if (busCategory.CommunicationType == BusCategory.CategoryType.AssignedProtocol)
                {
                    var clonedBusCategory = busCategory.Clone();
                    requiredProtocols.Add(clonedBusCategory);
                }
            }

            this.RequiredProtocols = requiredProtocols.ToArray();
        }

        /// <summary>
        /// Device types take DeviceClassifications and module types take ModuleClassifications; any
        /// other TypeInfo gets a new empty list.
        /// </summary>
        private void HandleClassfications()
        {
            if (this.Fdt2TypeInfo is DeviceTypeInfo)
            {
                this.fdt2DeviceClassifications = ((DeviceTypeInfo)this.Fdt2TypeInfo).DeviceClassifications;
            }
            else if (this.Fdt2TypeInfo is ModuleTypeInfo)
            {
                this.fdt2DeviceClassifications = ((ModuleTypeInfo)this.Fdt2TypeInfo).ModuleClassifications;
            }
            else
            {
                this.fdt2DeviceClassifications = new FdtList<DeviceClassification>();
            }
        }

        private void HandleFunctionProvider()
        {
            // do nothing.
        }
    }
}
