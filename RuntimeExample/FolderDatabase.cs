/*
 * Implements the runtime's database (IDBAdapter2) on a local folder: the DTM catalog lives under
 * RootFolder/catalog and each project under RootFolder/projects/<name>. Every record derives from
 * Record, which ties it to a folder and locks it through this database's in-memory lock table,
 * keyed by the folder path. DataRecord adds engineering data and custom attributes files, and
 * Table<T> stores keyed records as sub-folders listed in order.txt. A project record holds a DTM
 * table and a topology table, and each DTM record holds an instance data record with its own table
 * of entries. Missing files read as null, and saving null deletes the file.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace RuntimeExample
{
    /// <summary>
    /// The caller's database as the runtime sees it (IDBAdapter2): a folder of this machine. The DTM catalog is
    /// the file catalog.xml; each project is a sub-folder with its engineering data, custom attributes, a folder of
    /// DTM records and one of topology records (each record again engineering data, custom attributes and, for
    /// DTMs, the instance data records). Locks are kept in memory (one process).
    /// </summary>
    public sealed class FolderDatabase : IDBAdapter2
    {
        /// <summary>
        /// Static, so byte file access is serialized across every FolderDatabase instance in the
        /// process, not just within one.
        /// </summary>
        private static readonly object FileLock = new object();
        /// <summary>
        /// Maps a record's folder path, compared without regard to case, to the user holding its
        /// lock; records of one database share it, so two record objects for the same folder see
        /// the same lock.
        /// </summary>
        private readonly Dictionary<string, UserInformation> locks = new Dictionary<string, UserInformation>(StringComparer.OrdinalIgnoreCase);

        public FolderDatabase(string rootFolder)
        {
            RootFolder = rootFolder;
            // CreateDirectory does nothing when the folder exists, so an existing database folder
            // is reused as it is.
            Directory.CreateDirectory(rootFolder);
        }

        public string RootFolder { get; }

        public IDTMCatalogRecord2 GetDtmCatalogRecord()
        {
            return new CatalogRecord(this, Path.Combine(RootFolder, "catalog"));
        }

        public IProjectRecord2 CreateNewProjectRecord(string projectName, UserInformation userInformation)
        {
            // Project names are sanitized first, so names that differ only in invalid file name
            // characters, such as "A/B" and "A_B", map to the same folder and the second is
            // refused as existing.
            string folder = ProjectFolder(projectName);
            if (Directory.Exists(folder))
            {
                throw new InvalidOperationException("The project " + projectName + " exists already.");
            }

            Directory.CreateDirectory(folder);
            // A fresh GUID is written once at creation and read back on every access to ProjectID.
            File.WriteAllText(Path.Combine(folder, "id.txt"), GuidConverter.GuidToString(Guid.NewGuid()));
            var record = new ProjectRecord(this, folder, projectName);
            // The creator receives the lock on the new project straight away; the lock result is
            // not checked.
            record.Lock(userInformation, out _);
            return record;
        }

        /// <summary>
        /// Read-only access returns the record without touching locks. Read-write access takes the
        /// lock, and when another user holds it the method returns null and reports that owner in
        /// competitiveUser.
        /// </summary>
        public IProjectRecord2 GetProjectRecord(string projectName, UserInformation userInformation, DataAccessModeEnum dataAccessMode, out UserInformation[] competitiveUser)
        {
            string folder = ProjectFolder(projectName);
            if (!Directory.Exists(folder))
            {
                throw new ArgumentException("There is no project " + projectName + ".", nameof(projectName));
            }

            var record = new ProjectRecord(this, folder, projectName);
            // An empty array, not null, is reported when there is no competing user.
            competitiveUser = new UserInformation[0];
            if (dataAccessMode == DataAccessModeEnum.readwrite)
            {
                if (!record.Lock(userInformation, out UserInformation owner))
                {
                    competitiveUser = new[] { owner };
                    return null;
                }
            }

            return record;
        }

        /// <summary>
        /// A project that does not exist is ignored rather than reported.
        /// </summary>
        public void DeleteProjectRecord(string projectName)
        {
            string folder = ProjectFolder(projectName);
            if (Directory.Exists(folder))
            {
                Directory.Delete(folder, true);
            }
        }

        /// <summary>The names of the projects of this database.</summary>
        public IEnumerable<string> ProjectNames
        {
            get
            {
                string projects = Path.Combine(RootFolder, "projects");
                // The names come from the folder names, so they are the sanitized forms, not
                // always the names the projects were created with.
                return Directory.Exists(projects) ? Directory.GetDirectories(projects).Select(Path.GetFileName) : Enumerable.Empty<string>();
            }
        }

        /// <summary>
        /// Each character that is invalid in a file name becomes '_', so every project name yields
        /// one folder directly under projects.
        /// </summary>
        private string ProjectFolder(string projectName)
        {
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                projectName = projectName.Replace(c, '_');
            }

            return Path.Combine(RootFolder, "projects", projectName);
        }

        /// <summary>
        /// Refuses the lock only when an owner is recorded, both users are known and their names
        /// differ, ignoring case. Example: after UserA locks a key, UserA or usera locking it again
        /// succeeds and stays the holder, while UserB gets false and owner set to UserA. A null
        /// user always succeeds.
        /// </summary>
        internal bool TryLock(string key, UserInformation user, out UserInformation owner)
        {
            lock (locks)
            {
                if (locks.TryGetValue(key, out owner) && owner != null && user != null
                    && !string.Equals(owner.UserName, user.UserName, StringComparison.OrdinalIgnoreCase))
                {
                    return false;
                }

                // A null user is stored as an empty UserInformation so the entry still exists and
                // IsLockedKey reports the key as held.
                locks[key] = user ?? new UserInformation();
                // On success owner is always null, even when the caller already held the lock.
                owner = null;
                return true;
            }
        }

        /// <summary>
        /// The entry is removed no matter which user holds it.
        /// </summary>
        internal void ReleaseLock(string key)
        {
            lock (locks)
            {
                locks.Remove(key);
            }
        }

        internal bool IsLockedKey(string key)
        {
            lock (locks)
            {
                return locks.ContainsKey(key);
            }
        }

        private static byte[] ReadBytes(string file)
        {
            lock (FileLock)
            {
                // Null, not an empty array, when the file does not exist.
                return File.Exists(file) ? File.ReadAllBytes(file) : null;
            }
        }

        /// <summary>The runtime saves a record from several threads (a DTM's start and its own callbacks): one file access at a time.</summary>
        private static void WriteBytes(string file, byte[] data)
        {
            lock (FileLock)
            {
                // The parent folder is created first so that writing, or deleting for null data,
                // finds its directory.
                Directory.CreateDirectory(Path.GetDirectoryName(file));
                if (data == null)
                {
                    File.Delete(file);
                }
                else
                {
                    File.WriteAllBytes(file, data);
                }
            }
        }

        private static string ReadText(string file)
        {
            // Null when the file is missing; unlike ReadBytes this runs outside FileLock.
            return File.Exists(file) ? File.ReadAllText(file, Encoding.UTF8) : null;
        }

        private static void WriteText(string file, string text)
        {
            // Same rules as WriteBytes, null deletes and the folder is created first, but without
            // taking FileLock.
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            if (text == null)
            {
                File.Delete(file);
            }
            else
            {
                File.WriteAllText(file, text, Encoding.UTF8);
            }
        }

        /// <summary>
        /// Turns a record key into a folder name with the same replacement as ProjectFolder; keys
        /// that differ only in invalid characters share one folder, while key.txt keeps the key as
        /// given.
        /// </summary>
        private static string FileName(string key)
        {
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                key = key.Replace(c, '_');
            }

            return key;
        }

        /// <summary>A record of this database: a folder, locked through the database's lock table.</summary>
        private abstract class Record : IDBRecord2
        {
            /// <summary>
            /// Constructing a record creates its folder, so a mere lookup would create one; the
            /// table indexer therefore checks that the folder exists before creating a record
            /// object.
            /// </summary>
            protected Record(FolderDatabase database, string folder)
            {
                Database = database;
                Folder = folder;
                Directory.CreateDirectory(folder);
            }

            public DBRecordEvents2 Events { get; } = new DBRecordEvents2();

            /// <summary>
            /// True while any user holds this folder's key, including the caller itself.
            /// </summary>
            public bool IsLocked => Database.IsLockedKey(Folder);

            protected FolderDatabase Database { get; }

            protected string Folder { get; }

            /// <summary>
            /// OnLocked is raised only when the lock was taken; on refusal lockedByUser names the
            /// holder and no event is raised.
            /// </summary>
            public bool Lock(UserInformation userInformation, out UserInformation lockedByUser)
            {
                if (!Database.TryLock(Folder, userInformation, out lockedByUser))
                {
                    return false;
                }

                Events.OnLocked(this, userInformation);
                return true;
            }

            public void Unlock()
            {
                Database.ReleaseLock(Folder);
                // OnUnlocked is raised with no user after the lock table entry is removed.
                Events.OnUnlocked(this, null);
            }

            /// <summary>
            /// Only changedData is passed to listeners; changeInfo is dropped.
            /// </summary>
            public void TriggerDataChangedEvent(string changedData, string changeInfo)
            {
                Events.OnDataChanged(changedData);
            }

            /// <summary>
            /// Disposing neither unlocks the record nor removes its folder; a lock stays until
            /// Unlock.
            /// </summary>
            public void Dispose()
            {
            }
        }

        private sealed class CatalogRecord : Record, IDTMCatalogRecord2
        {
            /// <summary>
            /// Icons are held only in this object's memory, not in the catalog folder;
            /// GetDtmCatalogRecord creates a new record each call, so icons saved through one
            /// record do not appear in another.
            /// </summary>
            private readonly List<DTMCatalogIcon> icons = new List<DTMCatalogIcon>();

            public CatalogRecord(FolderDatabase database, string folder)
                : base(database, folder)
            {
            }

            public string Load()
            {
                // An empty string, not null, when no catalog has been saved yet.
                return ReadText(Path.Combine(Folder, "catalog.xml")) ?? string.Empty;
            }

            public void Save(string content)
            {
                WriteText(Path.Combine(Folder, "catalog.xml"), content);
            }

            public void SaveIcons(ReadOnlyCollection<DTMCatalogIcon> newIcons)
            {
                // Appends without removing earlier icons, so saving the same icons twice keeps
                // both copies until ClearAllIcons.
                icons.AddRange(newIcons);
            }

            public ReadOnlyCollection<DTMCatalogIcon> LoadIcons()
            {
                return icons.AsReadOnly();
            }

            public void ClearAllIcons()
            {
                icons.Clear();
            }
        }

        /// <summary>
        /// Adds engineering data (engineering.bin) and custom attributes (attributes.xml) in the
        /// record's folder; loading gives null when nothing was saved, and saving null deletes the
        /// file.
        /// </summary>
        private class DataRecord : Record
        {
            public DataRecord(FolderDatabase database, string folder)
                : base(database, folder)
            {
            }

            public void SaveEngineeringData(byte[] engineeringData)
            {
                WriteBytes(Path.Combine(Folder, "engineering.bin"), engineeringData);
            }

            public byte[] LoadEngineeringData()
            {
                return ReadBytes(Path.Combine(Folder, "engineering.bin"));
            }

            public void SaveCustomAttributes(string customAttributesData)
            {
                WriteText(Path.Combine(Folder, "attributes.xml"), customAttributesData);
            }

            public string LoadCustomAttributes()
            {
                return ReadText(Path.Combine(Folder, "attributes.xml"));
            }
        }

        private sealed class ProjectRecord : DataRecord, IProjectRecord2
        {
            public ProjectRecord(FolderDatabase database, string folder, string projectName)
                : base(database, folder)
            {
                ProjectName = projectName;
                // Both tables live in sub-folders of the project folder and create those folders
                // on construction.
                DTMTable = new DtmTable(database, Path.Combine(folder, "dtms"));
                TopologyTable = new TopologyTable(database, Path.Combine(folder, "topology"));
            }

            public string ProjectName { get; }

            /// <summary>
            /// Only the path is computed; this class does not create the bulk folder.
            /// </summary>
            public string BulkDataRootPath => Path.Combine(Folder, "bulk");

            /// <summary>
            /// Read from id.txt on each access; null if that file is missing.
            /// </summary>
            public string ProjectID => ReadText(Path.Combine(Folder, "id.txt"));

            public IDTMTable2 DTMTable { get; }

            public ITopologyTable2 TopologyTable { get; }
        }

        /// <summary>The records of a table: one sub-folder each, in the order they were added.</summary>
        private abstract class Table<T> where T : class
        {
            /// <summary>
            /// The table folder is created on construction, so an empty table is a folder without
            /// order.txt.
            /// </summary>
            protected Table(FolderDatabase database, string folder)
            {
                Database = database;
                Folder = folder;
                Directory.CreateDirectory(folder);
            }

            protected FolderDatabase Database { get; }

            protected string Folder { get; }

            /// <summary>
            /// Yields null for an unknown key instead of creating the record, since the record
            /// constructor would create its folder.
            /// </summary>
            public T this[string key] => Directory.Exists(Path.Combine(Folder, FileName(key))) ? Create(key) : null;

            /// <summary>
            /// The index runs over the ordered, deduplicated keys; an index outside that range
            /// throws.
            /// </summary>
            public T this[int index] => Create(Keys()[index]);

            /// <summary>
            /// Creates the record folder, stores the original key in key.txt and appends the key to
            /// order.txt. Adding a key twice appends it twice, but Keys removes duplicates: adding
            /// a, b, a leaves a, b, with a in its first position.
            /// </summary>
            public T Add(string key)
            {
                string folder = Path.Combine(Folder, FileName(key));
                Directory.CreateDirectory(folder);
                WriteText(Path.Combine(folder, "key.txt"), key);
                File.AppendAllText(Path.Combine(Folder, "order.txt"), key + Environment.NewLine);
                return Create(key);
            }

            public void Remove(string key)
            {
                string folder = Path.Combine(Folder, FileName(key));
                if (Directory.Exists(folder))
                {
                    Directory.Delete(folder, true);
                }

                // Rewrites order.txt without any occurrence of the key, using the list Keys has
                // already cleaned.
                File.WriteAllLines(Path.Combine(Folder, "order.txt"), Keys().Where(k => k != key));
            }

            public int Count()
            {
                return Keys().Count;
            }

            protected abstract T Create(string key);

            /// <summary>
            /// Reads order.txt and drops empty lines, keys whose folder no longer exists and
            /// repeated keys, keeping the first occurrence; without order.txt the table is empty
            /// even if record folders exist.
            /// </summary>
            private List<string> Keys()
            {
                string order = Path.Combine(Folder, "order.txt");
                return File.Exists(order)
                    ? File.ReadAllLines(order).Where(k => k.Length > 0 && Directory.Exists(Path.Combine(Folder, FileName(k)))).Distinct().ToList()
                    : new List<string>();
            }
        }

        private sealed class DtmTable : Table<IDTMRecord2>, IDTMTable2
        {
            public DtmTable(FolderDatabase database, string folder)
                : base(database, folder)
            {
            }

            public void RemoveDTM(string dtmId)
            {
                Remove(dtmId);
            }

            protected override IDTMRecord2 Create(string key)
            {
                // Every lookup builds a new record object over the same folder; state lives only
                // in the files and the lock table.
                return new DtmRecord(Database, Path.Combine(Folder, FileName(key)), key);
            }
        }

        private sealed class TopologyTable : Table<ITopologyRecord2>, ITopologyTable2
        {
            public TopologyTable(FolderDatabase database, string folder)
                : base(database, folder)
            {
            }

            protected override ITopologyRecord2 Create(string key)
            {
                return new TopologyRecord(Database, Path.Combine(Folder, FileName(key)), key);
            }
        }

        private sealed class DtmRecord : DataRecord, IDTMRecord2
        {
            public DtmRecord(FolderDatabase database, string folder, string dtmId)
                : base(database, folder)
            {
                DTMID = dtmId;
                // Each DTM record keeps its instance data in an instance sub-folder, with its
                // entries under instance/records.
                InstanceData = new InstanceDataRecord(database, Path.Combine(folder, "instance"));
            }

            public string DTMID { get; }

            public IDTMInstanceData InstanceData { get; }
        }

        private sealed class TopologyRecord : DataRecord, ITopologyRecord2
        {
            public TopologyRecord(FolderDatabase database, string folder, string nodeId)
                : base(database, folder)
            {
                // The topology node id is the table key the record was added or looked up with.
                NodeID = nodeId;
            }

            public string NodeID { get; }
        }

        /// <summary>The instance data of a DTM (FDT 1.2 persistence): named byte records with a descriptor.</summary>
        private sealed class InstanceDataRecord : Record, IDTMInstanceData
        {
            private readonly InstanceTable table;

            public InstanceDataRecord(FolderDatabase database, string folder)
                : base(database, folder)
            {
                table = new InstanceTable(database, Path.Combine(folder, "records"));
            }

            /// <summary>
            /// Stored as a GUID in braces ("B" format), which the Guid constructor parses back;
            /// Guid.Empty when nothing was stored or the file is empty.
            /// </summary>
            public Guid FormatId
            {
                get
                {
                    string text = ReadText(Path.Combine(Folder, "format.txt"));
                    return string.IsNullOrEmpty(text) ? Guid.Empty : new Guid(text);
                }

                set
                {
                    WriteText(Path.Combine(Folder, "format.txt"), value.ToString("B"));
                }
            }

            /// <summary>
            /// Gives null for an unknown key, as the table indexer does.
            /// </summary>
            public IDTMInstanceDataRecord this[string key] => table[key];

            public IDTMInstanceDataRecord this[int index] => table[index];

            /// <summary>
            /// Adding an existing key returns a record over the same folder, keeping its old
            /// descriptor and data.
            /// </summary>
            public IDTMInstanceDataRecord AddRecord(string key)
            {
                return table.Add(key);
            }

            public void RemoveRecord(string key)
            {
                table.Remove(key);
            }

            public int Count()
            {
                return table.Count();
            }
        }

        private sealed class InstanceTable : Table<IDTMInstanceDataRecord>
        {
            public InstanceTable(FolderDatabase database, string folder)
                : base(database, folder)
            {
            }

            protected override IDTMInstanceDataRecord Create(string key)
            {
                // Entries are not Records: creating one neither creates a folder nor takes part in
                // locking; their folder comes from Table.Add.
                return new InstanceEntry(Path.Combine(Folder, FileName(key)), key);
            }
        }

        private sealed class InstanceEntry : IDTMInstanceDataRecord
        {
            private readonly string folder;

            public InstanceEntry(string folder, string key)
            {
                this.folder = folder;
                Key = key;
            }

            public string Key { get; }

            public string Descriptor
            {
                // Null when no descriptor was set; setting null deletes the file.
                get { return ReadText(Path.Combine(folder, "descriptor.txt")); }
                set { WriteText(Path.Combine(folder, "descriptor.txt"), value); }
            }

            public byte[] ReadData()
            {
                // Null until data has been written; WriteData(null) deletes the file again.
                return ReadBytes(Path.Combine(folder, "data.bin"));
            }

            public void WriteData(byte[] data)
            {
                WriteBytes(Path.Combine(folder, "data.bin"), data);
            }
        }
    }
}
