using System;
using System.Globalization;
using System.Xml.XPath;
using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Persistence.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// Class representing an identification entry from the FDT 2.0 catalog. It represents a device or a sub device identification (TC3.5.2).
    /// </summary>
    internal class DeviceIdentificationEntryFdt2 : IDeviceIdentificationEntry
    {
        /// <summary>
        /// The device identification data.
        /// </summary>
        private readonly DTMCatalogDataset.DeviceIdentificationRow identificationRow;
        
        /// <summary>
        /// The DTM catalog data.
        /// </summary>
        private readonly IDtmCatalogData catalogData;
        
        /// <summary>
        /// The protocol ID <see cref="IdentAttribute"/>.
        /// </summary>
        private IdentAttribute protocolIdAttribute;

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceIdentificationEntryFdt2"/> class.
        /// </summary>
        /// <param name="catalogData">The FDT 2.0 DTM catalog data.</param>
        /// <param name="identificationRow">The device identification data.</param>
        internal DeviceIdentificationEntryFdt2( IDtmCatalogData catalogData, DTMCatalogDataset.DeviceIdentificationRow identificationRow )
        {
            this.catalogData = catalogData;
            this.identificationRow = identificationRow;
        }

        /// <summary>
        /// Gets the serialized <see cref="DeviceIdentInfo"/> object as an XML string.
        /// </summary>
        /// <value>The XML serialized <see cref="DeviceIdentInfo"/> object.</value>
        public string FdtXml
        {
            get { return this.identificationRow.FDTXML; }
        }

        /// <summary>
        /// Gets the type of the FDT XML.
        /// </summary>
        /// <value>The FDT XML type.</value>
        public string FDTXmlType
        {
            get { return this.identificationRow.FDTXmlType; }
        }

        /// <summary>
        /// Gets the device type information related to this device identification.
        /// </summary>
        /// <value>The <see cref="IDeviceTypeInfoEntry"/> object.</value>
        public IDeviceTypeInfoEntry DeviceTypes
        {
            // A new device type object is built from the row on every read.
            get { return this.catalogData.CreateDeviceTypeInfo( this.identificationRow.DeviceTypeRow ); }
        }

        /// <summary>
        /// Gets the Vendor ident.
        /// </summary>
        /// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute ManufacturerId
        {
            get
            {
                // Each attribute getter deserializes FDTXML again; results are not cached except
                // for ProtocolID.
                DeviceIdentInfo identInfo = this.GetDeviceIdentInfo();

                if( identInfo != null )
                {
                    try
                    {
                        return this.CreateIdentAttribute( identInfo.ManufacturerId, WellKnownIdentAttributeNames.ManufacturerId );
                    }
                    catch( NullReferenceException )
                    {
                        return null;
                    }
                }
                else
                {
                    // When the ident info is null an empty-valued attribute is returned instead of
                    // null.
                    return new SimpleIdentAttribute( WellKnownIdentAttributeNames.ManufacturerId, string.Empty );
                }
            }
        }

        /// <summary>
        /// Gets the device type ident.
        /// </summary>
        /// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute DeviceTypeId
        {
			get
			{
                DeviceIdentInfo identInfo = this.GetDeviceIdentInfo();

                if( identInfo != null )
                {
                    try
                    {
                        return this.CreateIdentAttribute( identInfo.DeviceTypeId, WellKnownIdentAttributeNames.DeviceTypeId );
                    }
                    catch( NullReferenceException )
                    {
                        return null;
                    }
                }
                else
                {
                    return new SimpleIdentAttribute( WellKnownIdentAttributeNames.DeviceTypeId, string.Empty );
                }
			}
        }

        /// <summary>
        /// Gets the bus protocol id ident.
        /// </summary>
        /// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute BusProtocol
        {
            get
            {
                DeviceIdentInfo identInfo = this.GetDeviceIdentInfo();

                if( identInfo != null )
                {
					// The "B" format writes the GUID in braces, for example
					// {00000000-0000-0000-0000-000000000000}.
					return new SimpleIdentAttribute( WellKnownIdentAttributeNames.BusProtocol, identInfo.ProtocolId.ToString( "B" ) );
                }
                else
                {
                    return new SimpleIdentAttribute( WellKnownIdentAttributeNames.BusProtocol, string.Empty );
                }
            }
        }

		/// <summary>
        /// Gets the device protocol ident.
		/// </summary>
		/// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute ProtocolID
		{
			// Built once on first access and cached, unlike the other attributes.
			get { return ( this.protocolIdAttribute ?? ( this.protocolIdAttribute = new SimpleIdentAttribute( WellKnownIdentAttributeNames.ProtocolId, this.identificationRow.ProtocolID.ToString() ) ) ); }
		}

        /// <summary>
		/// Gets the bus protocol version ident.
        /// </summary>
        /// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute BusProtocolVersion
        {
            // Always empty; the bus protocol version is not read from the ident info.
            get { return new SimpleIdentAttribute( WellKnownIdentAttributeNames.BusProtocolVersion, string.Empty ); }
        }

        /// <summary>
        /// Gets the bus protocol identification profile ident.
        /// </summary>
        /// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute ProtocolIdentificationProfile
        {
            get
            {
                DeviceIdentInfo identInfo = this.GetDeviceIdentInfo();

                if( identInfo != null )
                {
                    try
                    {
                        return this.CreateIdentAttribute( identInfo.ProtocolIdentificationProfile, WellKnownIdentAttributeNames.ProtocolIdentificationProfile );
                    }
                    catch( NullReferenceException )
                    {
                        return null;
                    }
                }
                else
                {
                    return new SimpleIdentAttribute( WellKnownIdentAttributeNames.ProtocolIdentificationProfile, string.Empty );
                }
            }
        }

        /// <summary>
        /// Gets the software revision ident.
        /// </summary>
        /// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute SoftwareRevision
        {
            get
            {
                DeviceIdentInfo identInfo = this.GetDeviceIdentInfo();

                if( identInfo != null )
                {                
                    try
                    {
                        return this.CreateIdentAttribute( identInfo.SoftwareRevision, WellKnownIdentAttributeNames.SoftwareRevision );
                    }
                    catch( NullReferenceException )
                    {
                        return null;
                    }
                }
                else
                {
                    return new SimpleIdentAttribute( WellKnownIdentAttributeNames.SoftwareRevision, string.Empty );
                }
            }
        }

        /// <summary>
        /// Gets the hardware revision ident.
        /// </summary>
        /// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute HardwareRevision
        {
            get
            {
                DeviceIdentInfo identInfo = this.GetDeviceIdentInfo();

                if( identInfo != null )
                {                
                    try
                    {
                        return this.CreateIdentAttribute( identInfo.HardwareRevision, WellKnownIdentAttributeNames.HardwareRevision );
                    }
                    catch( NullReferenceException )
                    {
                        return null;
                    }
                }
                else
                {
                    return new SimpleIdentAttribute( WellKnownIdentAttributeNames.HardwareRevision, string.Empty );
                }                
            }
        }

        /// <summary>
        /// Gets the support level ident.
        /// </summary>
        /// <value>The <see cref="IdentAttribute"/> object.</value>
        public IdentAttribute SupportLevel
        {
            get
            {
                DeviceIdentInfo identInfo = this.GetDeviceIdentInfo();

                if( identInfo != null )
                {
                    // Written with the invariant culture so the text does not depend on the
                    // current locale.
                    return new SimpleIdentAttribute( WellKnownIdentAttributeNames.SupportLevel, identInfo.SupportLevel.ToString( System.Globalization.CultureInfo.InvariantCulture ) );
                }
                else
                {
                    return new SimpleIdentAttribute( WellKnownIdentAttributeNames.SupportLevel, string.Empty );
                }
            }
        }

		/// <summary>
		/// Gets the custom <see cref="IdentAttribute"/>.
		/// </summary>
		/// <value>A <see cref="ICustomIdentAttributes"/> object.</value>
        public ICustomIdentAttributes CustomIdentAttributes
        {
            get
			{
                DeviceIdentInfo identInfo = this.GetDeviceIdentInfo();
                FdtList<DeviceIdentValue<string>> protocolSpecificProperties = null;
                FdtList<DeviceIdentValue<string>> deviceSpecificProperties = null;

                try
                {
                    // If identInfo is null the property access throws, which is caught and leaves
                    // null, giving an empty attribute set.
                    protocolSpecificProperties = identInfo.ProtocolSpecificProperties;
                }
                catch( NullReferenceException )
                {
                    // Just ignore it.
                }

                try
                {
                    deviceSpecificProperties = identInfo.DeviceSpecificProperties;
                }
                catch( NullReferenceException )
                {
                    // Just ignore it.
                }

                CustomIdentAttributesFdt2 customAttributes = new CustomIdentAttributesFdt2( protocolSpecificProperties, deviceSpecificProperties, this.identificationRow.ProtocolID );

                // Callers get null rather than an empty collection when no custom values exist.
                if( !customAttributes.HasCustomAttributes )
                {
                    return null;
                }

                return customAttributes;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance supports FDT2.0 and FDT1.2 DTMs.
		/// </summary>
		/// <value><see langword="true"/> if it supports FDT2.0 and FDT1.2 DTMs; otherwise, <see langword="false"/>.</value>
        public bool SupportsFdt1Versions
        {
            // True when the DTM's FDT version row says 1.2.x, read through the device type and DTM
            // info rows.
            get { return GetFdtVersion().IsFdt12X; }
        }

		/// <summary>
		/// Gets the sub device type.
		/// </summary>
		/// <value>The sub device type.</value>
		public string SubDeviceType
		{
			get { return this.identificationRow.SubDeviceType; }
		}
		#region Helper methods

        private FDTVersion GetFdtVersion()
        {
            DTMCatalogDataset.FdtVersionRow versionRow = identificationRow.DeviceTypeRow.DTMInfoRow.FdtVersionRow;
            return new FDTVersion( new Version( versionRow.Major, versionRow.Minor, versionRow.Build, versionRow.Revision ) );
        }

        /// <summary>
        /// Deserializes and return the <see cref="DeviceIdentInfo"/> object as an XML string.
        /// </summary>
        /// <returns>The <see cref="DeviceIdentInfo"/> object.</returns>
        private DeviceIdentInfo GetDeviceIdentInfo()
        {
            // FDTXML holds Base64 of the serialized bytes, not plain XML; invalid Base64 throws
            // FormatException.
            return new StandardSerializer().Deserialize<DeviceIdentInfo>( Convert.FromBase64String( this.identificationRow.FDTXML ) );
        }

        /// <summary>
        /// Creates the <see cref="IdentAttribute"/> object for the given <see cref="DeviceIdentValue{string}"/> argument.
        /// </summary>
        /// <param name="identValue">The <see cref="DeviceIdentValue{string}"/> object.</param>
        /// <param name="name">The device identification name entry.</param>
        /// <returns>The <see cref="IdentAttribute"/> object.</returns>
        private IdentAttribute CreateIdentAttribute( DeviceIdentValue<string> identValue, string name )
        {
            if( ( identValue != null ) && !string.IsNullOrEmpty( identValue.Value ) )
            {
                return new SimpleIdentAttribute( name, identValue.Value );
            }
            else if( identValue?.RegularExpressions != null )
            {
                // Unlike the other branches, the given name is not passed on to the regex
                // attribute.
                return InternalFactoryFdt2.BuildRegExpIdentAttribute( identValue.RegularExpressions );
            }
            else
            {
                return new SimpleIdentAttribute( name, string.Empty );
            }
        }
        #endregion
    }
}
