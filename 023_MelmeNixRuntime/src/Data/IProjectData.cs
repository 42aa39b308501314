// PRQA S 3218 EOF
namespace MelmeNix.Runtime.Data
{
    using MelmeNix.Runtime.Callbacks;

    /// <summary>
    /// Key interface for data access module. 
    /// </summary>
    internal interface IProjectData : ILockable, IFlushable, ICustomizable, System.IDisposable
    {
        event DataChangedEventHandler DataChanged;
        event RecordChangedEventHandler RecordChanged;

        /// <summary>
        /// Array snapshot of the plug-in data records.
        /// </summary>
        IDtmData[] DtmData { get; }
        ITopologyNodeData[] TopologyData { get; }
        NodeIdList RootNodeIds { get; }
        string ProjectName { get; }
        string BulkDataRootPath { get; }
        /// <summary>
        /// Pending changes that are not yet committed.
        /// </summary>
        bool HasOpenTransaction { get; }

        /// <summary>
        /// Returns a stored icon by its name.
        /// </summary>
        System.Drawing.Icon GetDeviceIconByName(string iconName);
        /// <summary>
        /// False when the icon was not added.
        /// </summary>
        bool AddDeviceIcon(string iconName, System.Drawing.Icon icon);

        /// <summary>
        /// Creates a new project record through the adapter.
        /// </summary>
        void CreateRecord(IDBAdapter2 databaseAdapter, string projectName);

        /// <summary>
        /// Open a project in the given mode.
        /// </summary>
        /// <param name="databaseAdapter">Database adapter callback.</param>
        /// <param name="projectName">Name of the project to open.</param>
        /// <param name="requestedAccessMode">Access mode</param>
        /// <param name="competitiveUser">A list of users holding the necessary lock</param>
        /// <returns><code>True</code> if open the project was successfully; otherwise <code>False</code>.</returns>
        bool OpenRecord(IDBAdapter2 databaseAdapter, string projectName, DataAccessModeEnum requestedAccessMode
            , out UserInformation[] competitiveUser);
        
        /// <summary>
        /// Creates and adds a plug-in record with the given id.
        /// </summary>
        IDtmData AddDtmData(string id);
        IDtmData GetDtmData(int index);
        /// <summary>
        /// Lookup by id.
        /// </summary>
        IDtmData GetDtmData(string id);
        /// <summary>
        /// False when the id is not present.
        /// </summary>
        bool RemoveDtmData(string id);

        /// <summary>
        /// Creates a topology node with the given id.
        /// </summary>
        ITopologyNodeData AddTopologyNodeData(string id);
        ITopologyNodeData GetTopologyNodeData(int index);
        bool RemoveTopologyNodeData(string id);

        /// <summary>
        /// Removes the whole project.
        /// </summary>
        void Delete();
    }

    
}
