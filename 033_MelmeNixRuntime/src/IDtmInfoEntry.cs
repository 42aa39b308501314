using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Device type independent DTM meta information which would be coded in 
    /// the XML block xml:DtmInfo for a device type.
    /// </summary>
    public interface IDtmInfoEntry
    {
        /// <summary>
        /// Optional persistent and well known custom attributes.
        /// </summary>
        ICustomAttributes CustomAttributes { get; }

        /// <summary>
        /// Version of the FDT interface (e.g. "2.0").
        /// </summary>
        /// <remarks>
        /// If the FDT Xml version is not available "1.2" is returned.
        /// </remarks>
        Version FdtVersion { get; }

        /// <summary>
        /// DTM name.
        /// </summary>
        string Name { get; }

        /// <summary>
        /// DTM version.
        /// </summary>
        string Version { get; }

        /// <summary>
        /// Creation date e.g. '2006-01-31T12:00:00.000' (format for CET).
        /// </summary>
        string Date { get; }

        /// <summary>
        /// Vendor of the DTM.
        /// </summary>
        /// <remarks>
        ///  The vendor can be retrieved using convenience method <see cref="IDTMCatalog.DTMVendorQuery"/>
        ///  </remarks>
        IDtmVendorEntry Vendor { get; }

        /// <summary>
        /// Id of DTM type.
        /// </summary>
        Guid DtmTypeId { get; }

        /// <summary>
        /// DTM init data.
        /// </summary>
        string DtmInitData { get; }

        /// <summary>
        /// Root path of DTM installation.
        /// </summary>
        string DtmRootPath { get; }

        /// <summary>
        /// Gets the device types provided by this DTM.
        /// </summary>
        /// <value>The device types.</value>
        IDeviceTypeInfoEntry[] DeviceTypes { get; }
    }
}
