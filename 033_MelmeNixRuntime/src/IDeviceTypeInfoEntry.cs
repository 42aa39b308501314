using System;
using System.Drawing;
using Fdt;
using Fdt.Dtm;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Encapsulates the meta data of a device type and exposes it like it 
    /// was passed via XML (qualified via <see cref="FdtVersion"/>).
    /// </summary>
    public interface IDeviceTypeInfoEntry
    {
        /// <summary>
        /// Optional persistent custom attributes.
        /// </summary>
        ICustomAttributes CustomAttributes { get; }

        /// <summary>
        /// Information about the DTM, if the device type is also a Device DTM, otherwise <c>null</c>.
        /// </summary>
        IDtmInfoEntry DTM { get; }

        /// <summary>
        /// The FDT XML chunk of this element.
        /// </summary>
        string FDTXml { get; }

        /// <summary>
        /// Device type name.
        /// </summary>
        string Name { get; }


        /// <summary>
        /// Version of DeviceType.
        /// </summary>
        /// <remarks>
        /// Can be null for FDT 2.0 device types.
        /// </remarks>
        string Version { get; }

        /// <summary>
        /// Used version of the FDT interface (1.2 or 2.0).
        /// </summary>
        Version FdtVersion { get; }

        /// <summary>
        /// Creation date.
        /// </summary>
        /// <remarks>
        /// Should be the XML date format, e.g. '2006-01-31T12:00:00.000+01:00' (example for CET zone). 
        /// The format is not enforced however.
        /// </remarks>
        string Date { get; }


        /// <summary>
        /// Device vendor of this device type.
        /// </summary>
        /// <remarks>The vendor can be obtained using convenience method <see cref="IDTMCatalog.DeviceVendorQuery"/></remarks>
        IDeviceVendorEntry Vendor { get; }

        /// <summary>
        /// Specific DeviceType ID. 
        /// </summary>
        Guid Id { get; }

        /// <summary>
        /// Specific DeviceType ID version. 
        /// </summary>
        string IdVersion { get; }

        /// <summary>
        /// Domain based classification in general.
        /// </summary>
        IDeviceClassificationEntry[] Classifications { get; }

        /// <summary>
        /// Device identification.
        /// </summary>
        IDeviceIdentificationEntry[] DeviceIdentifications { get; }

        /// <summary>
        /// Type of the device type.
        /// </summary>
        IDtmTypeEntry Type { get; }

        /// <summary>
        /// Internal type of the device type according to the FDT classification. It includes all media-independent (e.g. 
        /// sensors, gateways, …) and protocol-dependent (e.g. Profibus, HART, …) DTM types for 
        /// both engineering and commissioning DTMs.
        /// </summary>
        DtmCategory DTMType { get; }

        /// <summary>
        /// Large version (32x32 px) device icon of the device type resp. DTM.
        /// </summary>
        Icon DeviceIcon { get; }

        /// <summary>
        /// Supported protocols.
        /// </summary>
        IProtocolEntry[] SupportedProtocols { get; }

        /// <summary>
        /// Required protocols.
        /// </summary>
        IProtocolEntry[] RequiredProtocols { get; }

        /// <summary>
        /// Supported languages.
        /// </summary>
        ILanguageEntry[] SupportedLanguages { get; }

        /// <summary>
        /// The data set format used by this device type. <b>Note that DTM instances
        /// can have different formats.
        /// </b> 
        /// </summary>
        /// <remarks>The format should be used during creation of a DTM with  corresponding device type.
        /// <para>Even FDT2 Device types must support the data set format version 1.0!</para></remarks>
        /// <value>The format.</value>
        /// <returns>The format or null if none is specified.</returns>
        /// <remarks>The format can be obtained using convenience method <see cref="IDTMCatalog.DataSetFormatQuery"/> on
        ///  <see cref="IDTMCatalog"/> interface</remarks>
        IDataSetFormatEntry CurrentDataSetFormatInfo { get; }

        /// <summary>
        /// Data set formats supported by this device type or its DTM. The supported formats are the
        /// formats that could be set via <see cref="IDeviceTypeInfoEntry.CurrentDataSetFormatInfo"/>.
        /// There can be HMI programs which can interpret all formats and DTMs of device types which
        /// supports just the format 1.0, only.
        /// </summary>
        /// <remarks>The supported format can be obtained using a convenience method <see cref="IDTMCatalog.DataSetFormatQuery"/></remarks>
        /// <value>The supported formats.</value>
        ISupportedDataSetFormatEntry[] SupportedDataSetFormatInfos { get; }
    }
}
