/*
 * Serves the FDT runtime's database calls from memory. The adapter holds a single file-backed
 * catalog record and a dictionary of project records keyed by name. Each project record owns a DTM
 * table and a topology table, and each DTM record owns a data set of keyed byte records. Every
 * record class except the data-set entries derives from clsDbRecord for locking and events. Tables
 * guard their lists by locking the list itself. Null values passed to save methods are stored as
 * empty arrays or strings, so the matching load methods never return null.
 */
namespace PWDO_FDT.Runtime
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.IO;
    using System.Linq;

    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;

    /// <summary>
    /// The project database the add-in hands to the FDT runtime (IEnvironment.Database). The
    /// runtime's projects live only as long as the frame's project is open: the devices and their
    /// data are kept in the frame's project file (each in its node's persistent data), so the
    /// project records stay in memory. The DTM catalog is kept in a file of the frame's common
    /// data folder, so that it stands before the next catalogue scan.
    /// </summary>
    internal class clsDatabaseAdapter : IDBAdapter2
    {
        /// <summary>
        /// GetDtmCatalogRecord returns this same instance every time, so its lock flag and icons
        /// are shared by all callers.
        /// </summary>
        private readonly clsCatalogRecord m_CatalogRecord;
        /// <summary>
        /// Keys use the dictionary's default comparer, so project names are matched
        /// case-sensitively. Every access takes a lock on the dictionary.
        /// </summary>
        private readonly Dictionary<string, clsProjectRecord> m_Projects = new Dictionary<string, clsProjectRecord>();
        /// <summary>
        /// Each project's bulk data folder is a subfolder of this one, named after the project.
        /// </summary>
        private readonly string m_BulkDataPath;

        internal clsDatabaseAdapter(string catalogfile, string bulkdatapath)
        {
            m_CatalogRecord = new clsCatalogRecord(catalogfile);
            m_BulkDataPath = bulkdatapath;
        }

        public IDTMCatalogRecord2 GetDtmCatalogRecord()
        {
            return m_CatalogRecord;
        }

        public IProjectRecord2 CreateNewProjectRecord(string projectName, UserInformation userInformation)
        {
            // For example, a bulk path of D:\Bulk and the project P1 give D:\Bulk\P1. The folder
            // is not created here. Reusing a name replaces the old record, and the old record's
            // folder is not deleted.
            clsProjectRecord record = new clsProjectRecord(projectName, Path.Combine(m_BulkDataPath, projectName));
            lock (m_Projects) { m_Projects[projectName] = record; }
            return record;
        }

        public IProjectRecord2 GetProjectRecord(string projectName, UserInformation userInformation, DataAccessModeEnum dataAccessMode, out UserInformation[] competitiveUser)
        {
            // There are no other users, so no competing user is ever reported. The user and the
            // access mode are ignored.
            competitiveUser = new UserInformation[0];
            clsProjectRecord record;
            lock (m_Projects) { m_Projects.TryGetValue(projectName, out record); }
            // An unknown name gives null.
            return record;
        }

        public void DeleteProjectRecord(string projectName)
        {
            clsProjectRecord record;
            lock (m_Projects)
            {
                // Deleting an unknown name does nothing.
                if (!m_Projects.TryGetValue(projectName, out record)) return;
                m_Projects.Remove(projectName);
            }
            // The folder and its contents are removed outside the lock. If the delete throws, the
            // record is already gone from the dictionary.
            if (Directory.Exists(record.BulkDataRootPath)) Directory.Delete(record.BulkDataRootPath, true);
        }
    }

    /// <summary>
    /// A record of the database: one user only, so a lock is always granted.
    /// </summary>
    internal class clsDbRecord : IDBRecord2
    {
        private readonly DBRecordEvents2 m_Events = new DBRecordEvents2();
        /// <summary>
        /// Lock never refuses, even when the record is already locked. A null lockedByUser means no
        /// other holder.
        /// </summary>
        private bool m_Locked = false;

        public DBRecordEvents2 Events { get { return m_Events; } }

        public bool IsLocked { get { return m_Locked; } }

        public bool Lock(UserInformation userInformation, out UserInformation lockedByUser)
        {
            m_Locked = true;
            lockedByUser = null;
            // The flag is set before the event fires, so handlers that read IsLocked see true.
            m_Events.OnLocked(this, userInformation);
            return true;
        }

        public void Unlock()
        {
            m_Locked = false;
            // The locking user is not kept, so the unlocked event passes null.
            m_Events.OnUnlocked(this, null);
        }

        public void TriggerDataChangedEvent(string changedData, string changeInfo)
        {
            // Only changedData reaches the event; changeInfo is dropped.
            m_Events.OnDataChanged(changedData);
        }
    }

    /// <summary>
    /// The DTM catalog, kept in a file.
    /// </summary>
    internal class clsCatalogRecord : clsDbRecord, IDTMCatalogRecord2, IDtmCatalogRecordStream
    {
        private readonly string m_FileName;
        /// <summary>
        /// Icons live only in memory, not in the catalog file, so they are lost with the adapter.
        /// The collection starts empty and is never null.
        /// </summary>
        private ReadOnlyCollection<DTMCatalogIcon> m_Icons = new List<DTMCatalogIcon>().AsReadOnly();

        internal clsCatalogRecord(string filename)
        {
            m_FileName = filename;
        }

        public string Load()
        {
            // A missing file reads as an empty catalog, as before the first scan.
            return File.Exists(m_FileName) ? File.ReadAllText(m_FileName) : "";
        }

        public void Save(string content)
        {
            // Creating the folder first lets the first save work in a fresh data folder.
            // CreateDirectory does nothing if the folder exists. Null content writes an empty
            // file.
            Directory.CreateDirectory(Path.GetDirectoryName(m_FileName));
            File.WriteAllText(m_FileName, content ?? "");
        }

        public void SaveIcons(ReadOnlyCollection<DTMCatalogIcon> icons)
        {
            m_Icons = icons ?? new List<DTMCatalogIcon>().AsReadOnly();
        }

        public ReadOnlyCollection<DTMCatalogIcon> LoadIcons()
        {
            return m_Icons;
        }

        public void ClearAllIcons()
        {
            m_Icons = new List<DTMCatalogIcon>().AsReadOnly();
        }

        public Stream OpenReadStream()
        {
            // A missing file gives an empty stream of zero bytes instead of an exception. The
            // caller must dispose the returned stream.
            return File.Exists(m_FileName) ? (Stream)File.OpenRead(m_FileName) : new MemoryStream();
        }

        public Stream OpenWriteStream()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(m_FileName));
            // File.Create truncates an existing catalog and opens it without sharing. Until the
            // caller disposes this stream, Load and OpenReadStream cannot open the file.
            return File.Create(m_FileName);
        }

        /// <summary>
        /// There is nothing to release here; the caller owns the streams.
        /// </summary>
        public void Dispose()
        {
        }
    }

    /// <summary>
    /// A project of the runtime with its DTM and topology records.
    /// </summary>
    internal class clsProjectRecord : clsDbRecord, IProjectRecord2
    {
        private readonly string m_Name;
        /// <summary>
        /// The "B" format puts the GUID in braces. A new id is made for each record, so it changes
        /// whenever a project record is created again.
        /// </summary>
        private readonly string m_Id = Guid.NewGuid().ToString("B");
        private readonly string m_BulkDataRootPath;
        private readonly clsDtmTable m_DtmTable = new clsDtmTable();
        private readonly clsTopologyTable m_TopologyTable = new clsTopologyTable();
        private byte[] m_EngineeringData = new byte[0];
        private string m_CustomAttributes = "";

        internal clsProjectRecord(string name, string bulkdatarootpath)
        {
            m_Name = name;
            m_BulkDataRootPath = bulkdatarootpath;
        }

        public string ProjectName { get { return m_Name; } }
        public string BulkDataRootPath { get { return m_BulkDataRootPath; } }
        public string ProjectID { get { return m_Id; } }
        public IDTMTable2 DTMTable { get { return m_DtmTable; } }
        public ITopologyTable2 TopologyTable { get { return m_TopologyTable; } }

        public void SaveEngineeringData(byte[] projectData) { m_EngineeringData = projectData ?? new byte[0]; }
        public byte[] LoadEngineeringData() { return m_EngineeringData; }
        public void SaveCustomAttributes(string xmlCustomAttributes) { m_CustomAttributes = xmlCustomAttributes ?? ""; }
        public string LoadCustomAttributes() { return m_CustomAttributes; }

        public void Dispose()
        {
        }
    }

    internal class clsDtmTable : IDTMTable2
    {
        private readonly List<clsDtmRecord> m_Records = new List<clsDtmRecord>();

        public IDTMRecord2 this[string dtmId]
        {
            // Ids match ignoring case, and the first match wins; no match gives null. Add does not
            // check for duplicates, so several records can share an id. This indexer then finds
            // the first of them, while RemoveDTM removes all of them.
            get { lock (m_Records) { return m_Records.FirstOrDefault(r => string.Equals(r.DTMID, dtmId, StringComparison.OrdinalIgnoreCase)); } }
        }

        public IDTMRecord2 this[int index]
        {
            // An index out of range throws, as List indexing does.
            get { lock (m_Records) { return m_Records[index]; } }
        }

        public IDTMRecord2 Add(string dtmId)
        {
            // The record is built outside the lock; only adding it to the list is guarded.
            clsDtmRecord record = new clsDtmRecord(dtmId);
            lock (m_Records) { m_Records.Add(record); }
            return record;
        }

        public void RemoveDTM(string dtmId)
        {
            lock (m_Records) { m_Records.RemoveAll(r => string.Equals(r.DTMID, dtmId, StringComparison.OrdinalIgnoreCase)); }
        }

        public int Count()
        {
            lock (m_Records) { return m_Records.Count; }
        }
    }

    internal class clsDtmRecord : clsDbRecord, IDTMRecord2
    {
        private readonly string m_DtmId;
        /// <summary>
        /// Each DTM record creates its own data set and keeps it for its whole life.
        /// </summary>
        private readonly clsInstanceData m_InstanceData = new clsInstanceData();
        private byte[] m_EngineeringData = new byte[0];
        private string m_CustomAttributes = "";

        internal clsDtmRecord(string dtmid)
        {
            m_DtmId = dtmid;
        }

        public string DTMID { get { return m_DtmId; } }
        public IDTMInstanceData InstanceData { get { return m_InstanceData; } }

        public void SaveEngineeringData(byte[] engineeringData) { m_EngineeringData = engineeringData ?? new byte[0]; }
        public byte[] LoadEngineeringData() { return m_EngineeringData; }
        public void SaveCustomAttributes(string customAttributesData) { m_CustomAttributes = customAttributesData ?? ""; }
        public string LoadCustomAttributes() { return m_CustomAttributes; }
    }

    /// <summary>
    /// The data set of a DTM: its records by key.
    /// </summary>
    internal class clsInstanceData : clsDbRecord, IDTMInstanceData
    {
        private readonly List<clsInstanceDataRecord> m_Records = new List<clsInstanceDataRecord>();

        public Guid FormatId { get; set; }

        public IDTMInstanceDataRecord this[string key]
        {
            // Keys are compared with ==, so they are case-sensitive, unlike DTM ids and node ids.
            get { lock (m_Records) { return m_Records.FirstOrDefault(r => r.Key == key); } }
        }

        public IDTMInstanceDataRecord this[int index]
        {
            get { lock (m_Records) { return m_Records[index]; } }
        }

        public IDTMInstanceDataRecord AddRecord(string key)
        {
            lock (m_Records)
            {
                // The search and the insert run under one lock, so an existing key returns its
                // record with its data. For example, calling AddRecord("a") twice leaves Count()
                // at 1, even when two threads call it at once.
                clsInstanceDataRecord record = m_Records.FirstOrDefault(r => r.Key == key);
                if (record == null)
                {
                    record = new clsInstanceDataRecord(key);
                    m_Records.Add(record);
                }
                return record;
            }
        }

        public void RemoveRecord(string key)
        {
            // Every record with the key is removed; an absent key does nothing.
            lock (m_Records) { m_Records.RemoveAll(r => r.Key == key); }
        }

        public int Count()
        {
            lock (m_Records) { return m_Records.Count; }
        }
    }

    internal class clsInstanceDataRecord : IDTMInstanceDataRecord
    {
        private readonly string m_Key;
        private byte[] m_Data = new byte[0];

        internal clsInstanceDataRecord(string key)
        {
            m_Key = key;
            // Descriptor starts as an empty string, not null.
            Descriptor = "";
        }

        public string Key { get { return m_Key; } }
        public string Descriptor { get; set; }
        public byte[] ReadData() { return m_Data; }
        /// <summary>
        /// The array is stored by reference, and ReadData returns that same array. A caller that
        /// changes the array afterwards changes the stored data.
        /// </summary>
        public void WriteData(byte[] data) { m_Data = data ?? new byte[0]; }
    }

    internal class clsTopologyTable : ITopologyTable2
    {
        private readonly List<clsTopologyRecord> m_Records = new List<clsTopologyRecord>();

        public ITopologyRecord2 this[string nodeId]
        {
            // Node ids match ignoring case, and the first match wins.
            get { lock (m_Records) { return m_Records.FirstOrDefault(r => string.Equals(r.NodeID, nodeId, StringComparison.OrdinalIgnoreCase)); } }
        }

        public ITopologyRecord2 this[int index]
        {
            get { lock (m_Records) { return m_Records[index]; } }
        }

        public ITopologyRecord2 Add(string nodeId)
        {
            // There is no duplicate check, so Remove below deletes every record with the id.
            clsTopologyRecord record = new clsTopologyRecord(nodeId);
            lock (m_Records) { m_Records.Add(record); }
            return record;
        }

        public void Remove(string nodeId)
        {
            lock (m_Records) { m_Records.RemoveAll(r => string.Equals(r.NodeID, nodeId, StringComparison.OrdinalIgnoreCase)); }
        }

        public int Count()
        {
            lock (m_Records) { return m_Records.Count; }
        }
    }

    internal class clsTopologyRecord : clsDbRecord, ITopologyRecord2
    {
        private readonly string m_NodeId;
        private byte[] m_EngineeringData = new byte[0];
        private string m_CustomAttributes = "";

        internal clsTopologyRecord(string nodeid)
        {
            m_NodeId = nodeid;
        }

        public string NodeID { get { return m_NodeId; } }

        public void SaveEngineeringData(byte[] engineeringData) { m_EngineeringData = engineeringData ?? new byte[0]; }
        public byte[] LoadEngineeringData() { return m_EngineeringData; }
        public void SaveCustomAttributes(string customAttributesData) { m_CustomAttributes = customAttributesData ?? ""; }
        public string LoadCustomAttributes() { return m_CustomAttributes; }
    }
}
