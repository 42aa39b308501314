using System;
using System.Drawing;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Data
{
  /// <summary>
  /// Date Transfer Object of persistent data for one project
  /// </summary>
  public interface IProjectData : ICustomizable, ILockable, IFlushable, IDisposable
  {
    event DataChangedEventHandler DataChanged;
    event RecordChangedEventHandler RecordChanged;

    /// <summary>
    /// Snapshots of the stored records; use the Add and Remove methods to change the set.
    /// </summary>
    IDtmData[] DtmData { get; }
    ITopologyNodeData[] TopologyData { get; }

    /// <summary>
    /// Topology nodes with no parent, from which the tree is walked.
    /// </summary>
    NodeIdList RootNodeIds { get; }

    string ProjectName { get; }
    string ProjectId { get; }
    int DtmCount { get; }
    int TopologyCount { get; }
    /// <summary>
    /// Return projekt as byte stream. This is used for import/export
    /// and to create a backup prior any structural change.
    /// </summary>
    byte[] BackUp { get; }

    /// <summary>
    /// Returns path accesible by parent to store globel files like database or device icons
    /// </summary>
    string BulkDataRootPath { get; }

    /// <summary>
    /// True while staged changes await commit or rollback.
    /// </summary>
    bool HasOpenTransaction { get; }
    IDataInfoProvider Helper { get; }

    /// <summary>
    /// Icons are looked up by name; AddDeviceIcon returns whether the icon was stored.
    /// </summary>
    Icon GetDeviceIconByName(string iconName);
    bool AddDeviceIcon(string iconName, Icon icon);

    /// <summary>
    /// Called by frame to supply actual database adapter to the data object,
    /// because so far record was created by core runtime, but realized by the
    /// persistence. .ince the project content will be serialized, the database
    /// is required to store data as well.
    /// Besides to that, the persistence is always able to pass a user desired name
    /// in constrast to the core, which creates a unique identifier. It's up to the
    /// UI if the unique identifier or the name is displayed or used as dataset variable.
    /// </summary>
    void CreateRecord(IDBAdapter2 databaseAdapter, string projectName);

    /// <summary>
    /// Called by frame to supply actual database adapter to the data object.
    /// </summary>
    bool OpenRecord(IDBAdapter2 databaseAdapter, string projectName, DataAccessModeEnum requestedAccessMode, out UserInformation[] competitiveUser);

    /// <summary>
    /// Ids identify records; Remove methods return false if no record has that id.
    /// </summary>
    IDtmData AddDtmData(string id);
    IDtmData GetDtmData(int index);
    IDtmData GetDtmData(string id);
    bool RemoveDtmData(string id);
    ITopologyNodeData AddTopologyNodeData(string id);
    ITopologyNodeData GetTopologyNodeData(int index);
    bool RemoveTopologyNodeData(string id);

    /// <summary>
    /// Removes the whole project from storage, not just this object.
    /// </summary>
    void Delete();
  }
}
