namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    using System;
    using System.Globalization;
    using Fdt;
    using Fdt.Dtm;
    using MelmeNix.DtmRuntime.Fdt3.Registration;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Persistence.Utilities;
    using MelmeNix.Runtime.Utilities.Fdt3;

    using t = global::t;

    /// <summary>
    /// Implements the IDeviceIdentificationEntry interface.
    /// </summary>
    internal class DeviceIdentificationEntryFdt3 : IDeviceIdentificationEntry
    {
        /// <summary>
        /// Database object.
        /// </summary>
        private readonly DTMCatalogDataset.DeviceIdentificationRow deviceIdentification;

        /// <summary>
        /// Catalog data.
        /// </summary>
        private readonly IDtmCatalogData catalogData;

        /// <summary>
        /// Protocol OID.
        /// </summary>
        private IdentAttribute protocolId;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceIdentificationEntryFdt3"/> class.
        /// </summary>
        /// <param name="newCatalogData">Catalog data.</param>
        /// <param name="deviceIdentificationRow">Database object.</param>
        internal DeviceIdentificationEntryFdt3(IDtmCatalogData newCatalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow)
        {
            // The row is kept and read on each access, so property values follow later changes to
            // the row.
            this.catalogData = newCatalogData;
            this.deviceIdentification = deviceIdentificationRow;
        }

        /// <summary>
        /// Gets the FDT-XML-ASCII string.
        /// </summary>
        public string FdtXml
        {
            get { return this.deviceIdentification.FDTXML; }
        }

        /// <summary>
        /// Gets the info about the xml type of the FdtXml property.
        /// </summary>
        /// <value>Type of the XML file.</value>
        public string FDTXmlType
        {
            get
            {
                return this.deviceIdentification.FDTXmlType;
            }
        }

        /// <summary>
        /// Gets the type of the device.
        /// </summary>
        /// <value>Device type.</value>
        public IDeviceTypeInfoEntry DeviceTypes
        {
            get
            {
                // A new device type info object is created from the row on every access.
                return this.catalogData.CreateDeviceTypeInfo(this.deviceIdentification.DeviceTypeRow);
            }
        }

        /// <summary>
        /// Gets the ManufacturerId attribute
        /// </summary>
        public IdentAttribute ManufacturerId
        {
            get
            {
                // The FDT-XML is base64 decoded and deserialized on every access, and nothing is
                // cached.
                var deviceIdentInfo = this.GetDeviceIdentInfo();

                if (deviceIdentInfo != null)
                {
                    try
                    {
                        // When both a value and expressions are present, the value wins; see
                        // ConvertDeviceIdentValueToIdentAttribute.
                        return this.ConvertDeviceIdentValueToIdentAttribute(
                        deviceIdentInfo.ManufacturerId, t.ek(775145446));
                    }
                    catch (NullReferenceException)
                    {
                        // A null reference during conversion yields null, while a missing ident
                        // info yields an empty attribute, so callers can receive either one.
                        return null;
                    }
                }

                return new SimpleIdentAttribute(t.ek(775145446), string.Empty);
            }
        }

        /// <summary>
        /// Gets the DeviceTypeId attribute
        /// </summary>
        public IdentAttribute DeviceTypeId
        {
            get
            {
                var deviceIdentInfo = this.GetDeviceIdentInfo();

                if (deviceIdentInfo != null)
                {
                    try
                    {
                        return this.ConvertDeviceIdentValueToIdentAttribute(
                            deviceIdentInfo.DeviceTypeId, t.ek(775145363));
                    }
                    catch (NullReferenceException)
                    {
                        return null;
                    }
                }

                return new SimpleIdentAttribute(t.ek(775145363), string.Empty);
            }
        }

        /// <summary>
        /// Gets the BusProtocol attribute
        /// </summary>
        public IdentAttribute BusProtocol
        {
            get
            {
                var deviceIdentInfo = this.GetDeviceIdentInfo();

                if (deviceIdentInfo != null)
                {
                    // A protocol id that cannot be formatted throws here; it is not caught in this
                    // getter.
                    return new SimpleIdentAttribute(
                        t.ek(775145358), deviceIdentInfo.ProtocolId.ToString(t.ek(775152064)));
                }

                return new SimpleIdentAttribute(t.ek(775145358), string.Empty);
            }
        }

        /// <summary>
        /// Gets the ProtocolID attribute
        /// </summary>
        public IdentAttribute ProtocolID
        {
            get
            {
                // The value is created once and then cached, unlike the other attributes.
                return this.protocolId ??
                       (this.protocolId = new SimpleIdentAttribute(
                           t.ek(775145402), this.deviceIdentification.ProtocolID.ToString()));
            }
        }

        /// <summary>
        /// Gets the BusProtocolVersion attribute
        /// This property is not supported by FDT3.
        /// </summary>
        public IdentAttribute BusProtocolVersion
        {
            // This is always empty for FDT 3.
            get { return new SimpleIdentAttribute(t.ek(775145384), string.Empty); }
        }

        /// <summary>
        /// Gets the ProtocolIdentificationProfile attribute
        /// </summary>
        public IdentAttribute ProtocolIdentificationProfile
        {
            get
            {
                var deviceIdentInfo = this.GetDeviceIdentInfo();

                if (deviceIdentInfo != null)
                {
                    try
                    {
                        return this.ConvertDeviceIdentValueToIdentAttribute(
                            deviceIdentInfo.ProtocolIdentificationProfile, t.ek(775145295));
                    }
                    catch (NullReferenceException)
                    {
                        return null;
                    }
                }

                return new SimpleIdentAttribute(t.ek(775145295), string.Empty);
            }
        }

        /// <summary>
        /// Gets the SoftwareRevision attribute
        /// </summary>
        public IdentAttribute SoftwareRevision
        {
            get
            {
                var deviceIdentInfo = this.GetDeviceIdentInfo();

                if (deviceIdentInfo != null)
                {
                    try
                    {
                        return this.ConvertDeviceIdentValueToIdentAttribute(
                            deviceIdentInfo.SoftwareRevision, t.ek(775145323));
                    }
                    catch (NullReferenceException)
                    {
                        return null;
                    }
                }

                return new SimpleIdentAttribute(t.ek(775145323), string.Empty);
            }
        }

        /// <summary>
        /// Gets the HardwareRevision attribute
        /// </summary>
        public IdentAttribute HardwareRevision
        {
            get
            {
                var deviceIdentInfo = this.GetDeviceIdentInfo();

                if (deviceIdentInfo != null)
                {
                    try
                    {
                        return this.ConvertDeviceIdentValueToIdentAttribute(
                            deviceIdentInfo.HardwareRevision, t.ek(775145216));
                    }
                    catch (NullReferenceException)
                    {
                        return null;
                    }
                }

                return new SimpleIdentAttribute(t.ek(775145216), string.Empty);
            }
        }

        /// <summary>
        /// Gets the SupportLevel attribute
        /// Support level
        /// "0" has the meaning: device is not supported and cannot be commissioned
        /// "100" has the meaning: device is supported and can be commissioned
        /// "1" to "99" have the meaning: device is not highly supported and cannot be commissioned => this value must be confirmed by the user
        /// </summary>
        public IdentAttribute SupportLevel
        {
            get
            {
                var deviceIdentInfo = this.GetDeviceIdentInfo();

                if (deviceIdentInfo != null)
                {
                    // For example, a support level of 100 becomes "100", formatted with the
                    // invariant culture so that it does not depend on locale.
                    return new SimpleIdentAttribute(
                        t.ek(775145273), deviceIdentInfo.SupportLevel.ToString(CultureInfo.InvariantCulture));
                }

                return new SimpleIdentAttribute(t.ek(775145273), string.Empty);
            }
        }

        /// <summary>
        /// Gets the CustomIdentAttributes attribute
        /// </summary>
        public ICustomIdentAttributes CustomIdentAttributes
        {
            get
            {
                // When the ident info is null, the property reads below throw
                // NullReferenceException, which is caught so that both lists remain null.
                var deviceIdentInfo = this.GetDeviceIdentInfo();

                FdtList<DeviceIdentValue<string>> protocolSpecificProperties = null;
                FdtList<DeviceIdentValue<string>> deviceSpecificProperties = null;

                try
                {
                    protocolSpecificProperties = deviceIdentInfo.ProtocolSpecificProperties;
                }
                catch (NullReferenceException)
                {
                }

                try
                {
                    deviceSpecificProperties = deviceIdentInfo.DeviceSpecificProperties;
                }
                catch (NullReferenceException)
                {
                }

                // The row's protocol id is passed in the device type id position.
                var attributes = new CustomIdentAttributesFdt3(
                    protocolSpecificProperties, deviceSpecificProperties, this.deviceIdentification.ProtocolID);

                // Null is returned rather than an empty collection when there are no attributes.
                return !attributes.HasCustomAttributes ? null : attributes;
            }
        }

        /// <summary>
        /// Returns the SubDeviceType for this device.
        /// </summary>
        /// <value>Device type name.</value>
        public string SubDeviceType
        {
            get
            {
                return this.deviceIdentification.SubDeviceType;
            }
        }

        /// <summary>
        /// Determines if this device supports FDT1.X usage.
        /// </summary>
        public bool SupportsFdt1Versions
        {
            get
            {
                return this.GetDeviceR12XInfo().IsFdt12X;
            }
        }

        /// <summary>
        /// Gets the FDT version info of the device's DTM.
        /// </summary>
        /// <returns>The FDT version of the DTM.</returns>
        private FDTVersion GetDeviceR12XInfo()
        {
            // This throws if the device type, DTM info or FDT version row is missing.
            var fdtVersionRow = this.deviceIdentification.DeviceTypeRow.DTMInfoRow.FdtVersionRow;
            return new FDTVersion(
                new Version(fdtVersionRow.Major, fdtVersionRow.Minor, fdtVersionRow.Build, fdtVersionRow.Revision));
        }

        /// <summary>
        /// Deserializes the device ident info from the FDT-XML string.
        /// </summary>
        /// <returns>Returns the device ident info.</returns>
        private DeviceIdentInfo GetDeviceIdentInfo()
        {
            var serializer = new StandardSerializer((IHashCalculator)null);

            // FDTXML holds base64 text, not raw XML; a malformed value throws FormatException,
            // which the callers do not catch.
            var serializedIdentInfo = Convert.FromBase64String(this.deviceIdentification.FDTXML);

            var result = serializer.Deserialize<DeviceIdentInfo>(
                serializedIdentInfo, UtilitiesFdt3Factory.CreateTypeResolver(this.catalogData.BaseAspects));

            return result;
        }

        /// <summary>
        /// Converts a DeviceIdentValue into an IdentAttribute
        /// </summary>
        /// <param name="deviceIdentValue">device ident value</param>
        /// <param name="name">IdentAttribute name</param>
        /// <returns>The converted IdentAttribute</returns>
        private IdentAttribute ConvertDeviceIdentValueToIdentAttribute(
            DeviceIdentValue<string> deviceIdentValue, string name)
        {
            // An empty string counts as having no value, so the code falls through to the regular
            // expressions.
            if (deviceIdentValue != null && !string.IsNullOrEmpty(deviceIdentValue.Value))
            {
                return new SimpleIdentAttribute(name, deviceIdentValue.Value);
            }
            else if (deviceIdentValue?.RegularExpressions != null)
            {
                return InternalFactoryFdt3.BuildRegExpIdentAttribute(deviceIdentValue.RegularExpressions);
            }

            // With neither a value nor expressions, a named attribute with an empty value is
            // returned instead of null.
            return new SimpleIdentAttribute(name, string.Empty);
        }
    }
}
