using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime.Persistence.Version310.Internal;
using MelmeNix.Runtime.BackwardCompatible;

namespace MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders
{
    using HelpInfo = MelmeNix.Runtime.Persistence.Version310.Internal.HelpInfo;
    /// <summary>
    /// Represents the abstraction of the <see cref="MelmeNix.Runtime.Persistence.Version310"/> type information.
    /// </summary>
    public abstract class TypeInfoProvider : IComparable
    {
        private static bool includeVersion;
        private string plainString;
        private string identifier;

        /// <summary>
        /// Version inclusion starts on, so identifiers contain the version unless it is switched
        /// off.
        /// </summary>
        static TypeInfoProvider()
        {
            SetVersionIncluded(true);
        }

        internal TypeInfoProvider()
        {
            this.Version = string.Empty;
            this.Vendor = string.Empty;
        }

        /// <summary>
        /// Gets the name of the type.
        /// </summary>
        public string Name { get; protected set; }

        /// <summary>
        /// Gets the version of the type.
        /// </summary>
        public string Version { get; protected set; }

        /// <summary>
        /// Gets the date of the type.
        /// </summary>
        public string Date { get; protected set; }

        /// <summary>
        /// Gets the vendor of the type.
        /// </summary>
        public string Vendor { get; protected set; }

        /// <summary>
        /// Gets the ID of the type.
        /// </summary>
        public Guid ID { get; protected set; }

        /// <summary>
        /// Gets the instance supported protocols.
        /// </summary>
        public BusCategory[] SupportedProtocols { get; protected set; }

        /// <summary>
        /// Gets the instance required protocols.
        /// </summary>
        public BusCategory[] RequiredProtocols { get; protected set; }

        /// <summary>
        /// Gets HelpInfos about DeviceHelp.
        /// </summary>
        public HelpInfo[] HelpInfos { get; protected set; }

        /// <summary>
        /// Gets current data set format for DTMs.
        /// </summary>
        public DatasetFormat CurrentDataSetFormat { get; protected set; }

        /// <summary>
        /// Gets supported data set formats for DTMs.
        /// </summary>
        public FdtList<DatasetFormat> SupportedDataSetFormats { get; protected set; }

        /// <summary>
        /// Gets the string identifier of the type.
        /// </summary>
        public string Identifier
        {
            // Built on first read and cached. Changing the version-inclusion setting or the
            // properties afterwards does not rebuild an identifier that is already cached.
            get { return this.identifier ?? (this.identifier = BuildIdentifier(this.GetIdentifierItems())); }
        }

        /// <summary>
        /// Gets/sets classifications of the instance.
        /// </summary>        
        public abstract FdtList<DeviceClassification> Classifications { get; protected set; }

        /// <summary>
        /// Gets the type of the instance.
        /// </summary>
        public abstract DtmCategory DTMType { get; }

        /// <summary>
        /// Gets/sets Fdt1.2x device type variant informations.
        /// </summary>
        /// <remarks>Will be null for Fdt2 or 1.0/1.1.</remarks>
        public abstract Fdt12XDeviceTypeVariant[] Fdt12XDeviceTypeVariants { get; protected set; }

        /// <summary>
        /// Gets the supported FDT version of the instance.
        /// </summary>
        public abstract FDTVersion SupportedFDTVersion { get; }

        /// <summary>
        /// Gets the icon of the instance.
        /// </summary>
        public abstract Icon DeviceIcon { get; }

        internal static bool IsVersionIncluded()
        {
            return includeVersion;
        }

        /// <summary>
        /// This is a process-wide static. It affects identifiers built after the change in every
        /// provider.
        /// </summary>
        internal static void SetVersionIncluded(bool value)
        {
            includeVersion = value;
        }

        /// <summary>
        /// Cached on first use, like Identifier. Later property changes do not update the compared
        /// value.
        /// </summary>
        internal string GetComparingValue()
        {
            return this.plainString ?? (this.plainString = this.BuildPlainString());
        }

        /// <summary>
        /// Provides a new TypeInfoProvider instance for a FDT 2.0 dtm.
        /// </summary>
        /// <param name="fdt2TypeInfo">The dtm type info.</param>
        /// <returns>A new TypeInfoProvider instance.</returns>
        public static TypeInfoProvider Create(TypeInfo fdt2TypeInfo)
        {            
            if (fdt2TypeInfo == null)
            {
                throw new ArgumentNullException("fdt2TypeInfo");
            }

            return new Fdt2TypeInfoProvider(fdt2TypeInfo);
        }

        /// <summary>
        /// Provides a new TypeInfoProvider instance for a FDT 1.2X dtm.
        /// </summary>
        /// <param name="dtmCategory">The category of dtm.</param>
        /// <param name="dtmProgId">The Prog ID of the dtm.</param>
        /// <param name="dtmDeviceTypeInfo">The serialized type info of the dtm.</param>
        /// <param name="supportedFdtVersion">The FDT version which dtm used.</param>
        /// <returns>A new TypeInfoProvider instance.</returns>
        public static TypeInfoProvider Create(DtmCategory dtmCategory, string dtmProgId, string dtmDeviceTypeInfo, FDTVersion supportedFdtVersion)
        {
            return new Fdt12xTypeInfoProvider(dtmCategory, dtmProgId, dtmDeviceTypeInfo, supportedFdtVersion);
        }

        /// <summary>
        /// Deserializes a byte array to a TypeInfoProvider instance.
        /// </summary>
        /// <param name="data">The byte array needs to be deserialized.</param>
        /// <returns>A new TypeInfoProvider instance.</returns>
        public static TypeInfoProvider Deserialize(byte[] data)
        {
            return Deserialize(data, new TypeBindingPolicy());
        }

        /// <summary>
        /// Tries the FDT 2.0 signature first, then 1.2x. Bytes that match neither throw
        /// NotSupportedException.
        /// </summary>
        public static TypeInfoProvider Deserialize(byte[] data, TypeBindingPolicy bindingPolicy)
        {
            if (Fdt2TypeInfoProvider.CouldDeserialize(data, bindingPolicy))
            {
                var typeInfoProvider = new Fdt2TypeInfoProvider();
                typeInfoProvider.Load(data, bindingPolicy);
                return typeInfoProvider;
            }

            if (Fdt12xTypeInfoProvider.CouldDeserialize(data, bindingPolicy))
            {
                var fdt12xTypeInfoProvider = new Fdt12xTypeInfoProvider();
                fdt12xTypeInfoProvider.LoadFromBytes(data, bindingPolicy);
                return fdt12xTypeInfoProvider;
            }

            throw new NotSupportedException(StringResources.GetString(732792346));
        }

        /// <summary>
        /// Serializes the instance to byte array.
        /// </summary>
        /// <returns>The serialized byte arry.</returns>
        public abstract byte[] Serialize();

        /// <summary>
        /// Compares the instance with another object.
        /// </summary>
        /// <param name="other">The object to compare with the instance.</param>
        /// <returns>The value of this comparison.</returns>
        public virtual int CompareTo(object other)
        {
            if (ReferenceEquals(this, other))
            {
                return 0;
            }

            var casted = other as TypeInfoProvider;

            if (casted != null)
            {
                // Compares case-insensitively on the joined comparing items. Two providers with
                // equal values count as equal for == even when they are different objects.
                return string.Compare(this.GetComparingValue(), casted.GetComparingValue(), StringComparison.OrdinalIgnoreCase);
            }

            return 1;
        }

        /// <summary>
        /// Provides equal behavior for two TypeInfoProvider objects.
        /// It uses <see cref="CompareTo"/> to evaluate the objects.
        /// </summary>
        /// <param name="a">The first object compare with.</param>
        /// <param name="b">The second object compare with.</param>
        /// <returns>True if the objects is same, otherwise false.</returns>
        public static bool operator ==(TypeInfoProvider a, TypeInfoProvider b)
        {
            // Also covers both sides being null, which counts as equal.
            if (ReferenceEquals(a, b))
            {
                return true;
            }

            if ((object)a == null || (object)b == null)            
            {
                return false;
            }

            return a.CompareTo(b) == 0;
        }

        /// <summary>
        /// Provides not equal behavior for two TypeInfoProvider objects.
        /// It uses <see cref="CompareTo"/> to evaluate the objects.
        /// </summary>
        /// <param name="a">The first object compare with.</param>
        /// <param name="b">The second object compare with.</param>
        /// <returns>False if the objects is same, otherwise true.</returns>
        public static bool operator !=(TypeInfoProvider a, TypeInfoProvider b)
        {
            return !(a == b);
        }

        /// <summary>
        /// Returns null for both a null list and an empty list, so callers only need one check.
        /// </summary>
        internal static FdtList<T> NullIfEmpty<T>(FdtList<T> list) where T : FdtDatatype<T>
        {
            if (list == null || list.Count <= 0)
            {
                return null;
            }

            return list;
        }

        /// <summary>
        /// Provides a comparing value by removing spaces and capitalizing all characters of the given string.
        /// </summary>
        /// <param name="value">The string that needs to be removed spaces and capitalized.</param>
        /// <returns>The string after removing spaces and captalizing.</returns>
        protected static string TrimCompareString(string value)
        {
            // Null and empty both give an empty string. For example, " ab 1 " becomes "AB 1",
            // because only the ends are trimmed and inner spaces stay.
            return !string.IsNullOrEmpty(value) ? value.Trim().ToUpperInvariant() : string.Empty;
        }

        /// <summary>
        /// Builds a string identifier according to the given guids.
        /// </summary>
        /// <param name="protocols">The guids used to calculate the string identifier.</param>
        /// <returns>The string identifier.</returns>
        protected static string BuildProtocolsString(IEnumerable<Guid> protocols)
        {
            if (protocols == null)
            {
                return string.Empty;
            }

            // Each id becomes its first 8 hex digits in upper case and an empty GUID becomes an
            // empty entry. For example, two ids give "1A2B3C4D,", and the trailing comma stands
            // for the empty one.
            return string.Join(@",", protocols.Select(BuildProtocolString).ToArray());
        }

        /// <summary>
        /// Builds a string identifier according to the given busCategories.
        /// </summary>
        /// <param name="protocols">The busCategories used to calculate the string identifier.</param>
        /// <returns>The string identifier.</returns>
        protected static string BuildProtocolsString(IEnumerable<BusCategory> protocols)
        {
            if (protocols == null)
            {
                return string.Empty;
            }

            // Null categories are skipped, and only their protocol ids are used.
            return BuildProtocolsString(protocols.Where(p => p != null).Select(p => p.ProtocolId));
        }

        /// <summary>
        /// Gets the identifier items of the type.
        /// </summary>
        /// <returns>The items used to build the string identifier.</returns>
        protected abstract string[] GetIdentifierItems();

        /// <summary>
        /// Gets a list of key items can be used to build a string form.
        /// </summary>
        /// <returns>The list of the key items in the string form.</returns>
        protected virtual List<string> GetComparingValueItems()
        {
            return new List<string>
                   {
                       TrimCompareString(this.Name), 
                       TrimCompareString(this.Vendor), 
                       TrimCompareString(this.Version), 
                       TrimCompareString(this.Date), 
                       GuidConverter.GuidToString(this.ID), 
                       this.DTMType.ToString(), 
                       this.SupportedFDTVersion.ToString()
                   };            
        }

        private static string BuildProtocolString(Guid protocol)
        {
            if (protocol == Guid.Empty)
            {
                return string.Empty;
            }

            return protocol.ToString(@"N").Substring(0, 8).ToUpperInvariant();
        }

        private static string BuildIdentifier(string[] itemString)
        {
            return string.Join(StringResources.GetString(732792538), itemString);
        }

        private string BuildPlainString()
        {
            var items = this.GetComparingValueItems();
            return string.Join(StringResources.GetString(732792538), items.ToArray());
        }
    }
}
