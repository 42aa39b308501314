using System;
using System.Collections.Generic;
using Fdt;
using Fdt.Dtm;
using Fdt.Frame.ImportExport;
using System.Linq;
using System.Drawing;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Defines the operations on a loaded DTM catalog.  
    /// <seealso cref="IRuntimeFrame.GetDTMCatalog(DataAccessModeEnum,UserInformation,ILogEventListener)"/>
    /// </summary>
    public interface IDTMCatalog : IDisposable
    {
        /// <summary>
        /// Gets a string containing the complete DTM catalog in FDT representation.  
        /// </summary>
        string DTMCatalogData { get; }

        /// <summary>
        /// Gets whether the list of installed DTMs is changed while the DTM catalog is locked ("Update" already called).
        /// In this case Update function must be called again to update  the DTM catalog.
        /// </summary>
        bool DTMInstallationChanged { get; }

        /// <summary>
        /// Gets the events that may be raised for this catalog.
        /// </summary>
        IDtmCatalogEvents Events { get; }

        /// <summary>
        /// Starts the update of the DTM catalog
        /// </summary>
        /// <remarks>
        /// If the current catalog is locked by the current caller (scope of IRuntimeFrame), then the catalog is
        /// only modified in memory, but the changed catalog is in no way permanently saved until <see cref="Save"/> is called
        /// or the current scope is terminated for the current caller (then all saved data is not reflected in the DTM catalog).
        /// </remarks>
        /// <seealso cref="IRuntimeFrame.GetDTMCatalog(DataAccessModeEnum,UserInformation,ILogEventListener)"/>
        void Update();

        /// <summary>
        /// Stops the update of the DTM Catalog
        /// </summary>
        /// <remarks>
        /// This cancels an update which is done by <see cref="Update"/>.
        /// </remarks>
        void StopUpdate();

        /// <summary>
        /// Stores all this catalog has changed since it was cached. 
        /// </summary>
        /// <remarks>
        /// If the data access mode wasn't specified ReadWrite the function will 
        /// lead to an exception. 
        /// </remarks>
        void Save();

        /// <summary>
        /// Query list of DTM supplier data.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "IdManufacturer"
        ///   - "Name"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "Name descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested DTM supplier data.
        /// </returns>
        IDtmVendorEntry[] DTMVendorQuery(string filterExpression, string sort);

        /// <summary>
        /// Query list of device supplier data.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "IdManufacturer"
        ///   - "Name"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "Name descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested supplier data. Never null.
        /// </returns>
        IDeviceVendorEntry[] DeviceVendorQuery(string filterExpression, string sort);

        /// <summary>
        /// Query list of device classification data.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "Classification"
        ///   - "Domain"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "Classification descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested device classification data. Never null.
        /// </returns>        
        IDeviceClassificationEntry[] DeviceClassificationQuery(string filterExpression, string sort);

        /// <summary>
        /// Query list of device ident data.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Attributes are
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "ManufacturerId"
        ///   - "DeviceTypeId"
        ///   - "SoftwareRevision"
        ///   - "HardwareRevision"
        ///   - "ProtocolID"
        ///   - "BusProtocol"
        ///   - "BusProtocolVersion"
        ///   - "ProtocolIdentificationProfile"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "ManufacturerId descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested device ident data. Never null.
        /// </returns>
        IDeviceIdentificationEntry[] DeviceIdentificationQuery(string filterExpression, string sort);

        /// <summary>
        /// Query list of protocol data.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "Id" 
        ///   - "Name"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "ManufacturerId descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested protocol data. Never null.
        /// </returns>
        IProtocolEntry[] ProtocolQuery(string filterExpression, string sort);

        /// <summary>
        /// Query list of DTM data.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "Name"
        ///   - "Version"
        ///   - "Date"
        ///   - "DtmRootPath"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "Version descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested DTM data. Never null.
        /// </returns>                       
        IDtmInfoEntry[] DTMInfoQuery(string filterExpression, string sort);

        /// <summary>
        /// Query list of device type data.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "Name"
        ///   - "Version"
        ///   - "Date"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "Version descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested device type data. Never null.
        /// </returns>
        IDeviceTypeInfoEntry[] DeviceTypeQuery(string filterExpression, string sort);

        /// <summary>
        /// Quick query of device type data requested for a specific bus 
        /// protocol.
        /// </summary>
        /// <param name="requiredProtocol">The required bus protocol.</param>
        /// <returns>
        /// List of requested device types. Never null.
        /// </returns>
        IDeviceTypeInfoEntry[] DeviceTypeByProtocolQuery(BusCategory requiredProtocol);

        /// <summary>
        /// Query list of DTM type data.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "Type"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "Type descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested DTM type data. Never null.
        /// </returns>
        IDtmTypeEntry[] DTMTypeQuery(string filterExpression, string sort);

        /// <summary>
        /// Query list of data set format data..
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "Id"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "Id descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// List of requested data set format data. Never null.
        /// </returns>
        IDataSetFormatEntry[] DataSetFormatQuery(string filterExpression, string sort);

        /// <summary>
        /// Query of device types using a certain data set format.
        /// </summary>
        /// <param name="usedDataSetFormatInfo">The modificaton ID op the data set format.</param>
        /// <returns>
        /// List of requested device types. Never null.
        /// </returns>
        IDeviceTypeInfoEntry[] DeviceTypeUsingDataSetFormatQuery(Guid usedDataSetFormatInfo);

        /// <summary>
        /// Quick query of device types supporting a certain data set format.
        /// </summary>
        /// <param name="formatId">The modificaton ID op the data set format.</param>
        /// <returns>
        /// List of requested device types. Never null.
        /// </returns>
        IDeviceTypeInfoEntry[] DeviceTypeSupportingDataSetFormatQuery(Guid formatId);

        /// <summary>
        /// Quick device type matching according to GeneralDeviceIdentificationInfo.
        /// </summary>
        /// <param name="generalDeviceIdentificationInfo">The values the search will be based on.</param>
        /// <param name="doesSupportSubTopologyInterface">If true the result also contains gateways.</param>
        /// <returns>
        /// List of requested device types. Never null.
        /// </returns>
        MatchingDeviceResult[] DeviceTypesMatchingDeviceIdentQuery(IGeneralDeviceIdentificationInfo generalDeviceIdentificationInfo, bool doesSupportSubTopologyInterface);

        /// <summary>
        /// Query device classification grouped by classification.
        /// </summary>
        /// <param name="filterExpression">Query filter. Pass null to select all. Must not contain 'order by'.
        /// Operators are 
        ///  &lt;, ==, &gt;, &lt;=, !=, and, or, not, (), +, -, *, /.
        ///  Valid attributes are:
        ///   - "Type"
        /// </param>
        /// <param name="sort">Sort statement inside a select statement (e.g. "Classification descending"). Pass null to leave unsorted.</param>
        /// <returns>
        /// Requested data sorted by classification.
        /// </returns>
        IEnumerable<IGrouping<string, IDeviceClassificationEntry>> DeviceClassificationGroupedByClassificationQuery(string filterExpression, string sort);

        /// <summary>
        /// Loads the specified DTM image in the best possible size / color depth.
        /// </summary>
        /// <param name="deviceTypeId">The ID of the device type.</param>
        /// <param name="bitmapId">The bitmap identifier or null for the default DTM icon.</param>
        /// <returns>The best matching bitmap.</returns>
        Bitmap LoadDtmBitmap(Guid deviceTypeId, string bitmapId);
    }
}
