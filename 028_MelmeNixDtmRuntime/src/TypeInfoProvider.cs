using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime
{
    public abstract class TypeInfoProvider
    {
        private string _comparingValue;
        private string _identifier;

        #region Fields

        private string _name;
        private string _version;
        private string _date;
        private string _vendor;
        private Guid _id;
        private IReadOnlyCollection<BusProtocol> _supportedProtocols;
        private IReadOnlyCollection<BusProtocol> _requiredProtocols;
        private IHelpInfo[] _helpInfos;
        private DatasetFormat _currentDataSetFormat;
        private FdtList<DatasetFormat> _supportedDataSetFormats;

        #endregion

        #region Constructor

        protected TypeInfoProvider()
        {
            Version = string.Empty;
            Vendor = string.Empty;
        }

        #endregion

        #region Properties (public, abstract)

        public abstract DtmCategory DTMType { get;}

        /// <summary>
        /// Gets the version of the fdt transport layer, the dtm or the device supports.
        /// </summary>
        public abstract FDTVersion SupportedFDTVersion { get; }

        #endregion

        #region Properties (public)

        /// <summary>
        /// Gets the name of the DTM.
        /// </summary>
        public string Name
        {
            get { return _name; }
            protected set { _name = value; }
        }

        /// <summary>
        /// Gets the version of the DTM.
        /// </summary>
        public string Version
        {
            get { return _version; }
            protected set { _version = value; }
        }

        /// <summary>
        /// Gets the date of the DTM.
        /// </summary>
        public string Date
        {
            get { return _date; }
            protected set { _date = value; }
        }

        /// <summary>
        /// Get the vendor of the DTM.
        /// </summary>
        public string Vendor
        {
            get { return _vendor; }
            protected set { _vendor = value; }
        }

        /// <summary>
        /// Get the unique identifier for the DTM.
        /// </summary>
        public Guid ID
        {
            get { return _id; }
            protected set { _id = value; }
        }

        /// <summary>
        /// Gets the list of BusProtocols this DTM supports.
        /// </summary>
        public IReadOnlyCollection<BusProtocol>  SupportedProtocols
        {
            get { return _supportedProtocols; }
            protected set { _supportedProtocols = value; }
        }

        /// <summary>
        /// Gets the list of BusProtocols this DTM requires in order to be able to be run.
        /// </summary>
        public IReadOnlyCollection<BusProtocol> RequiredProtocols
        {
            get { return _requiredProtocols; }
            protected set { _requiredProtocols = value; }
        }

        public IHelpInfo[] HelpInfos
        {
            get { return _helpInfos; }
            protected set { _helpInfos = value; }
        }

        public DatasetFormat CurrentDataSetFormat
        {
            get { return _currentDataSetFormat; }
            protected set { _currentDataSetFormat = value; }
        }

        public FdtList<DatasetFormat> SupportedDataSetFormats
        {
            get { return _supportedDataSetFormats; }
            protected set { _supportedDataSetFormats = value; }
        }

        public string Identifier
        {
            get
            {
                return _identifier ?? (_identifier = BuildIdentifier(GetIdentifierItems()));
            }
        }

        #endregion

        #region Methods (protected, abstract)
        protected abstract string[] GetIdentifierItems();
        #endregion

        #region Static Methods (Framework internal)
        internal static void InitializeVersionSensitiveForDeviceType(bool versionSensitiveForDeviceType)
        {
            if (_versionSensitiveForDeviceType != null)
            {
                if (_versionSensitiveForDeviceType != versionSensitiveForDeviceType)
                {
                    throw new InvalidOperationException("InitializeVersionSensitiveForDeviceType can only be called once and the function is used to determine which fields are evaluated to identify a device type.");
                }
            }

            _versionSensitiveForDeviceType = versionSensitiveForDeviceType;
        }

        #endregion

        #region Static Properties (protected)
        /// <summary>
        /// Shall DeviceInfo contain all its properties to uniquily identify the device type or shall the hardware/firmware/software version numbers, the country/language, packcs, OPC/DTM identifier, not be part of it?
        /// </summary>
        protected static bool VersionSensitiveForDeviceType
        {
            get { return _versionSensitiveForDeviceType ?? true; }
        }
        #endregion

        #region API

        /// <summary>
        /// Get a comparison string. This string is used by CompareTo.
        /// </summary>
        public string ComparingValue
        {
            get
            {
                return _comparingValue ?? (_comparingValue = BuildComparingValue()); 
            }
        }

        /// <summary>
        /// Default implementation for comparing two objects
        /// </summary>
        /// <param name="other"></param>
        /// <returns></returns>
        public virtual int CompareTo(object other)
        {
            if (this == other)
            {
                return 0;
            }

            var otherProvider = other as TypeInfoProvider;
            if (otherProvider != null)
            {
                return String.Compare(ComparingValue, otherProvider.ComparingValue, StringComparison.OrdinalIgnoreCase);
            }

            return 1; //greater
        }

        /// <summary>
        /// Determines whether the specified System.Object is equal to the current System.Object.
        /// </summary>
        /// <param name="a">object left to compare</param>
        /// <param name="b">object right to compare</param>
        /// <returns></returns>
        public static bool operator ==(TypeInfoProvider a, TypeInfoProvider b)
        {
            if (ReferenceEquals(a, b))
            {
                return true;
            }

            if ((ReferenceEquals(a, null)) || (ReferenceEquals(b, null)))
            {
                return false;
            }

            return a.CompareTo(b) == 0;
        }

        /// <summary>
        /// Inequality operator.
        /// </summary>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        public static bool operator !=(TypeInfoProvider a, TypeInfoProvider b)
        {
            return !(a == b);
        }
        #endregion

        #region Helper

        #region String comparison
        /// <summary>
        /// TrimCompareString - The function passed string is converted into the format that is used for string comparison whithin.
        /// </summary>
        /// <param name="value">The string to be converted.</param>
        /// <returns>The converted string.</returns>
        protected static string TrimCompareString(string value)
        {
            if (!string.IsNullOrEmpty(value))
            {
                // Remove whitespaces. The string will be Uppercase to ignore Upper-/Lowercase differences.
                return value.Trim().ToUpperInvariant();
            }

            return string.Empty;
        }
        #endregion
        #endregion

        #region Protected Methods

        protected static string BuildProtocolsString(IEnumerable<Guid> protocols)
        {
            if (protocols == null)
            {
                return string.Empty;
            }
            return string.Join("_", (from protocolId in protocols select _getString(protocolId)).ToArray());
        }

        protected static string BuildProtocolsString(IReadOnlyCollection<BusProtocol> protocols)
        {
            if (protocols == null)
            {
                return string.Empty;
            }

            return BuildProtocolsString((from protocol in protocols where !ReferenceEquals(protocol, null) select protocol.ProtocolId));
        }

        /// <summary>
        /// Returns all fields that will be used to build the ComparingValue and consequently will be used for comparisons.
        /// </summary>
        /// <returns>List of strings that will be concatenated to ComparingValue.</returns>
        protected virtual List<string> GetComparingValueItems()
        {
            return new List<string>
            {
                TrimCompareString(Name),
                TrimCompareString(Vendor),
                TrimCompareString(Version),
                TrimCompareString(Date),
                GuidConverter.GuidToString(ID),
                DTMType.ToString(),
                SupportedFDTVersion.ToString()
            };
        }

        private static string _getString(Guid guid)
        {
            if (guid == Guid.Empty)
            {
                return string.Empty;
            }

            return guid.ToString("N").Substring(0, 8).ToUpperInvariant();
        }

        protected static string BuildIdentifier(string[] identifierItems)
        {
            return string.Join("-", identifierItems);
        }
        #endregion

        /// <summary>
        /// Gets the complete string to be used to compare DTMs. The returned string is an amalgamate of important DTM attributes.
        /// </summary>
        /// <returns>The string that contains the comparing value.</returns>
        private string BuildComparingValue()
        {
            List<string> comparingValues = GetComparingValueItems();

            return string.Join("-", comparingValues.ToArray());
        }

        #region Fields (static)
        private static bool? _versionSensitiveForDeviceType;
        #endregion
    }

}
