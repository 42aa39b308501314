// PRQA S 3218 EOF
namespace MelmeNix.Runtime.Data
{
    using MelmeNix.Runtime.Exceptions;
    using Fdt;
    using Fdt.Dtm;
    using Fdt.Frame.Storage;
    using Fdt.Dtm.Network;
    using System;
    using System.Collections.Generic;
    using Fdt.Frame;

    internal interface IDtmData : ILockable, IFlushable, ICustomizable, IDisposable
    {
        /// <summary>
        /// Raised for local changes; RecordChanged is raised for changes made by other users.
        /// </summary>
        event DataChangedEventHandler DataChanged;
        event RecordChangedEventHandler RecordChanged;

        /// <summary>
        /// Identifier of the plug-in within the project.
        /// </summary>
        string DtmId { get; }
        string XmlParameterTag { get; set; }
        /// <summary>
        /// One address per bus, so a device on several buses holds several entries.
        /// </summary>
        BusAddress[] DeviceBusAddress { get; set; }
        DtmCategory DtmCategory { get; }
        FDTVersion FdtVersion { get; }
        TypeInfoProvider DeviceTypeInfo { get; }
        TypeInfoProvider OriginalDeviceTypeInfo { get; }
        IDataset PersistentData { get; }
        /// <summary>
        /// Maps old topology nodes to new ones, for example after a migration.
        /// </summary>
        Dictionary<TopologyNode, TopologyNode> ChildIdMapping { get; set; }
        IEnumerable<BusCategory> ActiveProtocols { get; set; }
        IEnumerable<string> Fdt1BusInformationNodes { get; set; }

        /// <summary>
        /// While this is true, changes are not yet flushed.
        /// </summary>
        bool HasActiveTransaction { get; }

        /// <summary>
        /// Initializes the device type info the first time (DeviceTypeInfo and OriginalDeviceTypeInfo are set).<para/> 
        /// Update the original device type info without modifies the device type info.
        /// </summary>
        /// <param name="typeInfo">The new device type info</param>
        void InitalizeDeviceTypeInfo(TypeInfoProvider typeInfo);

        /// <summary>
        /// Updates ONLY the DeviceTypeInfo to the given value.
        /// The parameters will be reloaded (exception)!
        /// </summary>
        /// <param name="typeInfo">The device type info to use in the future (device migration).</param>
        void UpdateActiveDeviceTypeInfo(TypeInfoProvider typeInfo);

        /// <summary>
        /// Raises DataChanged for the given item.
        /// </summary>
        void TriggerDataChangedEvent(string changedData, string changeInfo);

        /// <summary>
        /// One address is stored per protocol id; setting it again replaces the earlier one.
        /// </summary>
        void SetFdt2BusAddress(Guid protocolId, AddressInfo addressInfo);

        AddressInfo GetFdt2BusAddress(Guid protocolId);

        /// <summary>
        /// Refreshes the type info from the catalog without a migration.
        /// </summary>
        void RefreshFdt2TypeInfoFromDtmCatalog(TypeInfoProvider updatedTypeInfoProvider);

        /// <summary>
        /// TypeChanged means all old parameters are dropped.
        /// </summary>
        MigrationInfo MigrationInfo { get; }
        void ResetMigrationState();


        /// <summary>
        /// Set for plug-ins that were imported into the project but not yet run.
        /// </summary>
        bool ImportedButNotStarted
        {
            get; set;
        }
    }

    /// <summary>
    /// None is the default value, 0.
    /// </summary>
    enum MigrationInfo { 
        /// <summary>
        /// No migration set
        /// </summary>
        None = 0,

        /// <summary>
        /// DTM type has changed. All old parameters will be removed.
        /// </summary>
        TypeChanged = 1,
    }
}
