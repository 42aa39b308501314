/*
 * Keeps a project's state in memory: engineering data (root node ids and device icons), plus one
 * wrapper per DTM and per topology node, all bound to a project record from an IDBAdapter2.
 * CreateRecord or OpenRecord must run first. They store the adapter and attach the record, and
 * AddDtmData, RemoveDtmData and the load/save overrides dereference Record with no null check.
 * OpenRecord reads the project's own data, then builds and refreshes one wrapper per table row,
 * all sharing this object's Helper. The Add/Remove methods keep the lists and the record's tables
 * in step. Dispose releases every wrapper and the record, and Delete then removes the project by
 * name.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Persistence.Version310;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime.Data
{
    /// <summary>
    /// The data of a project in the caller's project database (<see cref="IDBAdapter2"/>): the project record with
    /// the root node ids and device icons (project engineering data in the 3.1.0 stream format), one DTM record
    /// per DTM (<see cref="DtmData"/>) and one topology record per topology node (<see cref="TopologyNodeData"/>).
    /// </summary>
    internal class ProjectData : DatabaseInteractor, IProjectData
    {
        /// <summary>
        /// DTM wrappers in table order after OpenRecord. Each one gets the same Helper, so the
        /// project id set in AttachRecord reaches every DTM.
        /// </summary>
        private readonly List<DtmData> dtmData = new List<DtmData>();
        private readonly List<TopologyNodeData> topologyData = new List<TopologyNodeData>();
        /// <summary>
        /// Replaced wholesale by Deserialize. BackUp and Serialize always write whichever instance
        /// is current.
        /// </summary>
        private ProjectEngineeringData engineeringData = new ProjectEngineeringData();
        /// <summary>
        /// Built from the RootNodes of the current engineeringData, and rebuilt by Deserialize each
        /// time engineeringData is replaced, so the two stay paired.
        /// </summary>
        private NodeIdList rootNodeIds;
        /// <summary>
        /// Stays null until CreateRecord or OpenRecord runs, and while it is null Delete only
        /// disposes.
        /// </summary>
        private IDBAdapter2 database;

        /// <summary>
        /// The helper is made here from the project, and the record starts as null. DataHelper
        /// casts Helper back to BaseAspectsHelper, and that cast relies on this constructor.
        /// </summary>
        public ProjectData(IBaseAspects project)
            : base(new BaseAspectsHelper(project), null)
        {
            rootNodeIds = new NodeIdList(engineeringData.RootNodes);
        }

        public ICustomAttributes CustomAttributes
        {
            get { return GetCustomAttributes(); }
        }

        public IDtmData[] DtmData
        {
            // Each call builds a new array, but its elements are the live wrappers, not copies.
            get { return dtmData.Cast<IDtmData>().ToArray(); }
        }

        public ITopologyNodeData[] TopologyData
        {
            get { return topologyData.Cast<ITopologyNodeData>().ToArray(); }
        }

        public NodeIdList RootNodeIds
        {
            get { return rootNodeIds; }
        }

        public string ProjectName
        {
            // Returns null before a record is attached and after DisposeInternal clears DbRecord.
            get { return Record != null ? Record.ProjectName : null; }
        }

        public string ProjectId
        {
            get { return Record != null ? Record.ProjectID : null; }
        }

        public int DtmCount
        {
            get { return dtmData.Count; }
        }

        public int TopologyCount
        {
            get { return topologyData.Count; }
        }

        /// <summary>The project engineering data as stored.</summary>
        public byte[] BackUp
        {
            // Serializes the in-memory data on each call, unsaved changes included, rather than
            // reading the stored bytes.
            get { return EngineeringDataWriter.Write(engineeringData); }
        }

        public string BulkDataRootPath
        {
            get { return Record != null ? Record.BulkDataRootPath : null; }
        }

        public bool HasOpenTransaction
        {
            // False when there are no DTMs; otherwise true as soon as one wrapper reports an
            // active transaction.
            get { return dtmData.Any(d => d.HasActiveTransaction); }
        }

        private IProjectRecord2 Record
        {
            get { return (IProjectRecord2)DbRecord; }
        }

        private BaseAspectsHelper DataHelper
        {
            get { return (BaseAspectsHelper)Helper; }
        }

        public Icon GetDeviceIconByName(string iconName)
        {
            return engineeringData.GetIcon(iconName);
        }

        public bool AddDeviceIcon(string iconName, Icon icon)
        {
            return engineeringData.AddIcon(iconName, icon);
        }

        /// <summary>Creates the project record and writes empty project data.</summary>
        public void CreateRecord(IDBAdapter2 databaseAdapter, string projectName)
        {
            // Creation always runs in read-write mode, whatever mode the helper had before.
            DataHelper.AccessMode = DataAccessModeEnum.ReadWrite;
            database = databaseAdapter;
            AttachRecord(databaseAdapter.CreateNewProjectRecord(projectName, DataHelper.UserInformation));
            // Runs after AttachRecord because the save overrides write through Record.
            Flush();
        }

        /// <summary>
        /// Opens the project record and reads the project, DTM and topology data; false when another user holds
        /// the project (<paramref name="competitiveUser"/> names them).
        /// </summary>
        public bool OpenRecord(IDBAdapter2 databaseAdapter, string projectName, DataAccessModeEnum requestedAccessMode, out UserInformation[] competitiveUser)
        {
            DataHelper.AccessMode = requestedAccessMode;
            database = databaseAdapter;
            // On refusal, database and the access mode stay set, and competitiveUser is whatever
            // the adapter returned.
            IProjectRecord2 record = databaseAdapter.GetProjectRecord(projectName, DataHelper.UserInformation, requestedAccessMode, out competitiveUser);
            if (record == null)
            {
                return false;
            }

            AttachRecord(record);
            // Reads the project's own data before the child wrappers are built. RootNodeIds
            // returns a new list after this.
            Refresh();

            for (int i = 0; i < record.DTMTable.Count(); i++)
            {
                // Each DTM wrapper is refreshed as soon as it is made, so a failing read stops the
                // loop with the earlier wrappers already added.
                var data = new DtmData(Helper, record.DTMTable[i], string.Empty);
                data.Refresh();
                dtmData.Add(data);
            }

            for (int i = 0; i < record.TopologyTable.Count(); i++)
            {
                var data = new TopologyNodeData(Helper, record.TopologyTable[i]);
                data.Refresh();
                topologyData.Add(data);
            }

            return true;
        }

        public IDtmData AddDtmData(string id)
        {
            // The table entry is created at once, unlike a topology node's record. Ids are not
            // checked for duplicates, so the id lookup returns the first match.
            var data = new DtmData(Helper, Record.DTMTable.Add(id), string.Empty);
            dtmData.Add(data);
            return data;
        }

        public IDtmData GetDtmData(int index)
        {
            // Uses the list indexer, so an index outside 0 to DtmCount-1 throws
            // ArgumentOutOfRangeException.
            return dtmData[index];
        }

        public IDtmData GetDtmData(string id)
        {
            // Ordinal and case-insensitive, so "Dtm1" finds "DTM1". Returns null when nothing
            // matches.
            return dtmData.FirstOrDefault(d => string.Equals(d.DtmId, id, StringComparison.OrdinalIgnoreCase));
        }

        public bool RemoveDtmData(string id)
        {
            // The cast holds because the list only ever receives DtmData instances.
            var data = (DtmData)GetDtmData(id);
            if (data == null)
            {
                return false;
            }

            dtmData.Remove(data);
            data.Dispose();
            Record.DTMTable.RemoveDTM(id);
            return true;
        }

        public ITopologyNodeData AddTopologyNodeData(string id)
        {
            // Record is read inside the lambda, when the node first saves, not when the node is
            // added.
            var data = new TopologyNodeData(Helper, id, () => Record.TopologyTable.Add(id));
            topologyData.Add(data);
            return data;
        }

        public ITopologyNodeData GetTopologyNodeData(int index)
        {
            return topologyData[index];
        }

        public bool RemoveTopologyNodeData(string id)
        {
            var data = topologyData.FirstOrDefault(d => string.Equals(d.NodeId, id, StringComparison.OrdinalIgnoreCase));
            if (data == null)
            {
                return false;
            }

            topologyData.Remove(data);
            // Read before Dispose, because Dispose clears DbRecord and HasRecord would then always
            // be false. Only a node that got a record has a table row to remove.
            bool hasRecord = data.HasRecord;
            data.Dispose();
            if (hasRecord)
            {
                Record.TopologyTable.Remove(id);
            }

            return true;
        }

        /// <summary>Deletes the project from the database; nothing of it stays.</summary>
        public void Delete()
        {
            // Taken before Dispose, because Dispose clears DbRecord and ProjectName would then
            // return null.
            string projectName = ProjectName;
            Dispose();
            if (database != null && projectName != null)
            {
                database.DeleteProjectRecord(projectName);
            }
        }

        protected override void DisposeInternal()
        {
            // The children are released before the project record they came from.
            foreach (var data in dtmData)
            {
                data.Dispose();
            }

            foreach (var data in topologyData)
            {
                data.Dispose();
            }

            dtmData.Clear();
            topologyData.Clear();
            if (DbRecord != null)
            {
                ((IDisposable)DbRecord).Dispose();
                // Cleared so that ProjectName, ProjectId and BulkDataRootPath return null
                // afterwards.
                DbRecord = null;
            }
        }

        protected override void LoadData(out byte[] data)
        {
            data = Record.LoadEngineeringData();
        }

        protected override void SaveData(byte[] data)
        {
            Record.SaveEngineeringData(data);
        }

        protected override void LoadData(out string data)
        {
            data = Record.LoadCustomAttributes();
        }

        protected override void SaveData(string data)
        {
            Record.SaveCustomAttributes(data);
        }

        protected override byte[] Serialize()
        {
            return EngineeringDataWriter.Write(engineeringData);
        }

        protected override void Deserialize(byte[] data)
        {
            // Reads into a new object, so when both formats fail and the exception propagates, the
            // current data and rootNodeIds are left as they were.
            var loaded = new ProjectEngineeringData();
            try
            {
                loaded.Deserialize(data);
            }
            catch (Exceptions.EngineeringDataReadException)
            {
                // Project data of format 3.0.0: its root nodes and device icons are taken over.
                var old = new Persistence.Version300.ProjectEngineeringData();
                // Only an EngineeringDataReadException leads here, and only root nodes and device
                // icons are carried over into the 3.1.0 data.
                old.Deserialize(data);
                foreach (string rootNode in old.RootNodes)
                {
                    loaded.RootNodes.Add(rootNode);
                }

                foreach (System.Collections.DictionaryEntry icon in old.DeviceIcons)
                {
                    loaded.AddIcon((string)icon.Key, (Icon)icon.Value);
                }
            }

            engineeringData = loaded;
            // Rebuilt here, so a list fetched earlier from RootNodeIds belongs to the replaced
            // data.
            rootNodeIds = new NodeIdList(engineeringData.RootNodes);
        }

        private void AttachRecord(IProjectRecord2 record)
        {
            // DbRecord is set first because Record and the overrides read it. The project id goes
            // into the shared helper that every child wrapper uses.
            DbRecord = record;
            DataHelper.ProjectId = record.ProjectID;
            RegisterEvents();
            LockExclusive();
        }
    }
}
