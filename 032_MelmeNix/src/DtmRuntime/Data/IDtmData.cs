using System;
using System.Collections.Generic;
using MelmeNix.Runtime;
using Fdt.Dtm;
using Fdt.Frame;
using Fdt.Frame.Storage;

namespace MelmeNix.DtmRuntime.Data
{
  /// <summary>
  /// Date Transfer Object of persistent data for single DTM 
  /// </summary>
  public interface IDtmData : ICustomizable, ILockable, IFlushable, IDisposable
  {
    /// <summary>
    /// Raised for data changes; RecordChanged also carries the user whose change caused it.
    /// </summary>
    event DataChangedEventHandler DataChanged;
    event RecordChangedEventHandler RecordChanged;

    /// <summary>
    /// Returns the Id of assigned DTM instance
    /// </summary>
    string DtmId { get; }

    /// <summary>
    /// Returns SystemTag of assigned DTM instance. This tag is used to persist data, which
    /// is used by the FDT Frame and/or the communication UI part of DTM. This data is not relevant
    /// to the DTM runtime.
    /// </summary>
    Guid SystemTag { get; }
    /// <summary>
    /// Tag under which the device parameter XML is stored for this DTM.
    /// </summary>
    string XmlParameterTag { get; set; }

    /// <summary>
    /// <see cref="DtmCategory"/>
    /// </summary>
    DtmCategory DtmCategory { get; }

    /// <summary>
    /// <see cref="FdtVersion"/>
    /// </summary>
    FDTVersion FdtVersion { get; }

    /// <summary>
    /// Extracted type definition from DTM catalog to build a new device or device update
    /// based on actual IDD/UID or to work with proper Editor OR to derived a device process
    /// data instance. THis is never modified by the the FDT Frame.
    /// <note type="WARNING">
    /// For FDT2 (XML based DTM) the value needs to be derived from the catalog information.
    /// </note>
    /// </summary>
    ITypeInfoProvider DeviceTypeInfo { get; }

    /// <summary>
    /// Current assigned bus address by parent communication channel,. which manages this device
    /// </summary>
    string CurrentBusAddressString { get; set; }

    /// <summary>
    /// Type info the record was created with, kept alongside DeviceTypeInfo so a type change can be
    /// detected.
    /// </summary>
    ITypeInfoProvider OriginalDeviceTypeInfo { get; }

    /// <summary>
    /// Storage for serialized device data, which is under control of the client.
    /// For FDT2 XML based DTMs, frame is storing data in this dataset and preserved
    /// information of UID, to recreate <see cref="DeviceTypeInfo"/>. For binary DTMs data stored in
    /// <see cref="IDataset"/> contain serialized data from the DTM) 
    /// </summary>
    IDataset PersistentData { get; }

    /// <summary>
    /// Local version of the dictionary to map changes of device topology due to commit/rollback.
    /// Initialization is started be async load file. This dictionary will end up within the project container. 
    /// </summary>
    Dictionary<TopologyNode, TopologyNode> ChildIdMapping { get; set; }

    /// <summary>
    /// Bus protocols currently in use by this DTM; the collection is replaced as a whole, not
    /// edited.
    /// </summary>
    IReadOnlyCollection<BusProtocol> ActiveProtocols { get; set; }

    /// <summary>
    /// Persist  _BusInformations as xml string for each protocol
    /// </summary>
    IEnumerable<string> Fdt1BusInformationXmlNodes { get; set; }

    /// <summary>
    /// Returns <c>true</c>, if one or more objects have staged changes and <c>false</c>,
    /// if the object has no staged changes.
    /// Caller have to call CommitRecord or RollbackRecord method.
    /// </summary>
    bool HasActiveTransaction { get; }

    /// <summary>
    /// Migration information
    /// </summary>
    MigrationInfo MigrationInfo { get; }
    /// <summary>
    /// True when the device was imported but its DTM has not been started yet.
    /// </summary>
    bool ImportedButNotStarted { get; set; }

    /// <summary>
    /// Sets the type info the first time; UpdateActiveDeviceTypeInfo replaces the active one later.
    /// </summary>
    void InitalizeDeviceTypeInfo(ITypeInfoProvider typeInfo);
    void UpdateActiveDeviceTypeInfo(ITypeInfoProvider typeInfo);

    /// <summary>
    /// Raises DataChanged and RecordChanged with the given change description.
    /// </summary>
    void TriggerDataChangedEvent(string changedData, string changeInfo);
    void RefreshTypeInfoFromDtmCatalog(ITypeInfoProvider updatedTypeInfoProvider);
    /// <summary>
    /// Sets MigrationInfo back to None after a type change has been handled.
    /// </summary>
    void ResetMigrationState();

    /// <summary>
    /// Raw dataset bytes of an FDT1 DTM; WriteFdt1Dataset stores them back.
    /// </summary>
    byte[] ReadFdt1Dataset();
    void WriteFdt1Dataset(byte[] data);
  }

  /// <summary>
  /// TypeChanged marks a record whose device type differs from the one it was saved with.
  /// </summary>
  public enum MigrationInfo
  {
    None,
    TypeChanged,

    // The same values under the names the DTM data uses.
    NotMigrated = None,
    Migrated = TypeChanged,

      // The same values under the names the FDT 3 runtime uses.
      MigrateDtm = TypeChanged,

      // The same value under the name the FDT 2 runtime uses.
      IsMigrated = TypeChanged
  }
}
