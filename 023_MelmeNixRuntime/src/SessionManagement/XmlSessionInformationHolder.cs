using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.SessionManagement
{
    /// <summary>
    /// Represents a XML file-system session state holder.
    /// </summary>
    internal sealed class XmlSessionInformationHolder : ISessionInformationHolder
    {
        #region Fields

        private readonly string m_guid;
        private string m_name;
        private string m_path;

        private bool m_deleteAtDispose;
        private IDictionary<TypeInfoProvider, ISessionDtmSubstitute> m_dtmProxies;

        private XmlDocument m_document;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="XmlSessionInformationHolder" /> class.
        /// </summary>
        /// <param name="path">The file-system location, where the holders data should be temporarily persisted.</param>
        internal XmlSessionInformationHolder(string path)
        {
            m_dtmProxies = new Dictionary<TypeInfoProvider, ISessionDtmSubstitute>();

            // A path ending in ".xml" is an existing session file from a crashed instance; any
            // other path is treated as the folder for a fresh session.
            if (path.EndsWith(".xml", StringComparison.OrdinalIgnoreCase))
            {
                // The file is read before the path is split, so the proxies and the document exist
                // when the name and guid are taken from it.
                ReadFile(path);

                // crashed session were restored
                var separator = new Separator(path);

                m_path = separator.Path;
                m_name = separator.Name;
                m_guid = separator.Guid;
            }
            else
            {
                // GetLocation joins m_path and m_guid with no separator, so the folder path must
                // end with a backslash.
                if (!path.EndsWith("\\", StringComparison.OrdinalIgnoreCase))
                {
                    path += "\\";
                }

                m_path = path;
                // A folder that cannot be created is ignored here; later saves to it will then
                // report false.
                try
                {
                    if (!Directory.Exists(m_path))
                    {
                        Directory.CreateDirectory(m_path);
                    }
                }
                catch
                {
                    // eat any exception
                }

                m_name = string.Empty;
                // Each new session gets its own guid, so files of parallel instances in the same
                // folder never share a name.
                m_guid = Guid.NewGuid().ToString();
            }
        }

        /// <summary>
        /// Finalizes an instance of the <see cref="XmlSessionInformationHolder" /> class.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
        ~XmlSessionInformationHolder()
        {
            try
            {
                Dispose(false);
            }
            catch (Exception)
            {
                // eat any exception
            }
        }

        #endregion Constructors

        #region Properties

        /// <summary>
        /// Gets or sets the file-system location of the persisted holders data.
        /// </summary>
        public string Location
        {
            // Example: path "C:\\s\\", guid "g" and name "proj" give "C:\\s\\g.proj.xml".
            get { return GetLocation(m_name, "xml"); }

            set
            {
                // The old paths are taken before m_name changes, so the existing files can be
                // renamed to the new ones.
                var temp = Location;
                var tempBackUp = BackUpLocation;

                if (string.IsNullOrEmpty(value))
                {
                    // provide new title
                    m_name = "newProject";
                }
                else if (value.EndsWith(".fdt", StringComparison.OrdinalIgnoreCase))
                {
                    // strip the file extension
                    var index = value.LastIndexOf("\\", StringComparison.OrdinalIgnoreCase) + 1;
                    // A value with no backslash leaves the name unchanged; otherwise the last four
                    // characters, ".fdt", are cut off, so "C:\\p\\a.fdt" gives "a".
                    if (index > 0)
                    {
                        m_name = value.Substring(index, value.Length - index - 4);
                    }
                }

                // rename the old files
                SessionUtility.RenameFile(temp, Location);
                SessionUtility.RenameFile(tempBackUp, BackUpLocation);
            }
        }

        /// <summary>
        /// Gets the back up file of the project if it crashes.
        /// </summary>
        /// <value>The back up file of the project if it crashes.</value>
        public string BackUpLocation
        {
            get
            {
                var backUpFilename = m_name + "_" + SessionResources.Backup;
                // The back up file shares the guid and name of the session file but ends in
                // ".fdt".
                return GetLocation(backUpFilename, "fdt");
            }
        }

        /// <summary>
        /// Gets a combined string of the persisted information.
        /// </summary>
        public string Information
        {
            get
            {
                if (m_document == null)
                {
                    return string.Empty;
                }

                return m_document.OuterXml;
            }
        }

        #endregion Properties

        #region ISessionInformationHolder implementation

        /// <summary>
        /// Stores the information about the current states with the specified strategy.
        /// </summary>
        /// <param name="strategy">The strategy based on the current state of the DTM.</param>
        /// <returns><c>true</c> if the state could be persisted, otherwise <c>false</c>.</returns>
        public bool Store(ISessionInfoStrategy strategy)
        {
            if (strategy == null)
            {
                return false;
            }

            var typeInfo = strategy.DeviceTypeInfo;

            ISessionDtmSubstitute proxy;
            // The new substitute is given the dictionary, so it is expected to add itself under
            // this type info.
            if (!m_dtmProxies.ContainsKey(typeInfo))
            {
                // this DTM is new
                proxy = new SessionDtmSubstitute(m_dtmProxies, typeInfo);
            }
            else
            {
                // ... otherwise use an existing proxy
                proxy = m_dtmProxies[typeInfo];
                // Only a reused proxy gets its access time updated here.
                proxy.LastAccess = DateTime.Now;
            }

            // modify the proxy
            strategy.Run(proxy);

            // store the new information
            var retValue = StoreXml();
            return retValue;
        }

        /// <summary>
        /// Backs up the master DTM.
        /// </summary>
        /// <param name="backup">Back up data of the master DTM.</param>
        /// <returns><c>true</c> if the back up could be done, otherwise <c>false</c>.</returns>
        public bool BackUp(byte[] backup)
        {
            // Without a stored document no session file exists that would point to this back up,
            // so nothing is written.
            if (m_document == null || backup == null)
            {
                return false;
            }

            // make a string representation
            var unicodeDecoder = new UnicodeEncoding().GetDecoder();
            var chars = new char[unicodeDecoder.GetCharCount(backup, 0, backup.Length)];
            unicodeDecoder.GetChars(backup, 0, backup.Length, chars, 0);
            var data = new string(chars);

            // save string to file
            var retValue = SessionUtility.SaveData(BackUpLocation, data);
            return retValue;
        }

        #endregion ISessionInformationHolder implementation

        #region IDisposable implementation

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion IDisposable implementation

        #region Methods

        /// <summary>
        /// Reads information from all persisted session files and checks if the root element
        ///      and process-ids indicate a crashed application.
        /// </summary>
        /// <param name="location">The location of the sessions.</param>
        /// <param name="dtmList">The DtmList to store found DTMs in, if the project has crashed.</param>
        /// <returns>
        /// An array of project information elements, each holding the session file path
        ///      and the back up file path of a crashed project.
        /// </returns>
        public ISessionProjectInformation[] EvaluateCrashedProjects(string location, IInternalUnstableDtmList dtmList)
        {
            // get all files for the current session
            FileInfo[] sessionFiles;
            // A missing or unreadable folder yields an empty array instead of an exception.
            try
            {
                var di = new DirectoryInfo(location);
                sessionFiles = di.GetFiles("*.xml");
            }
            catch
            {
                return new ISessionProjectInformation[0];
            }

            var backUpFiles = new Dictionary<string, string>();
            var processIDs = new List<string>();

            try
            {
                // get all running process IDs
                var thisProcess = Process.GetCurrentProcess();
                // Only processes with the same name as this one count as running owners of a
                // session file.
                var processes = Process.GetProcessesByName(thisProcess.ProcessName);
                foreach (var process in processes)
                {
                    processIDs.Add(process.Id.ToString(CultureInfo.InvariantCulture));
                }

                // for every session file
                foreach (var sessionFile in sessionFiles)
                {
                    try
                    {
                        // create an XML document from the session file
                        var document = new XmlDocument();
                        var filePath = sessionFile.FullName;
                        document.Load(filePath);

                        var element = document.DocumentElement;
                        if (element == null)
                        {
                            continue;
                        }

                        // is it a session file
                        if (!element.Name.Equals(SessionResources.Session))
                        {
                            continue;
                        }

                        // is the application running that opened the session
                        var processId = element.GetAttribute(SessionResources.ID);
                        // A file whose recorded process ID still runs belongs to a live instance
                        // and is left alone; this includes this process's own file.
                        if (processIDs.Contains(processId))
                        {
                            // the application is still running.
                            // so nothing to do here...
                            continue;
                        }

                        // otherwise the application has crashed
                        // ...and we save...
                        backUpFiles.Add(filePath, element.GetAttribute(SessionResources.Backup));

                        // ...the all containing DTMs
                        dtmList.Load(element.GetElementsByTagName(SessionResources.DTM));
                    }
                    catch
                    {
                        // eat any exception
                    }
                }
            }
            catch (InvalidOperationException)
            {
                // this issue arises on win7 when there are no enough rights to get information about the process
                // this is normal behavior
            }

            var crashData = new ISessionProjectInformation[backUpFiles.Keys.Count];

            var keys = new string[crashData.Length];
            backUpFiles.Keys.CopyTo(keys, 0);

            for (var i = 0; i < keys.Length; i++)
            {
                var key = keys[i];
                var value = backUpFiles[key];

                crashData[i] = new SessionProjectInformation(key, value);
            }

            return crashData;
        }

        /// <summary>
        /// DTM says: "I have crashed !" if Notify Crash is called.
        /// </summary>
        public void NotifyCrashed()
        {
            // False clears the delete flag, so the session file is kept at dispose for a later
            // restore.
            SaveData(false);
        }

        /// <summary>
        /// Releases unmanaged and - optionally - managed resources
        /// </summary>
        /// <param name="disposing">
        /// <c>true</c> to release both managed and unmanaged resources;
        ///                           <c>false</c> to release only unmanaged resources.
        /// </param>
        private void Dispose(bool disposing)
        {
            // The finalizer path does not touch the proxies, which may already be finalized; it
            // only deletes the files.
            if (!disposing)
            {
                // non-managed disposing
                if (m_deleteAtDispose)
                {
                    // do not restore session, so delete crash file
                    SessionUtility.DeleteFile(Location);
                    SessionUtility.DeleteFile(BackUpLocation);
                }

                m_dtmProxies = null;
                m_path = null;
                m_name = null;
            }
            else
            {
                // managed disposing
                if (m_dtmProxies != null)
                {
                    // The values are copied first because disposing a proxy may remove it from the
                    // dictionary during the loop.
                    var proxies = new ISessionDtmSubstitute[m_dtmProxies.Values.Count];
                    m_dtmProxies.Values.CopyTo(proxies, 0);

                    foreach (var proxy in proxies)
                    {
                        proxy.Dispose();
                    }

                    m_dtmProxies.Clear();
                    m_dtmProxies = null;
                }

                // A second Dispose finds the path and name cleared and returns here, so files are
                // deleted only once.
                if (m_path == null || m_name == null)
                {
                    return;
                }

                // The files are deleted only when the last write came from StoreXml; after
                // NotifyCrashed they stay for recovery.
                if (m_deleteAtDispose)
                {
                    // do not restore session, so delete crash file
                    SessionUtility.DeleteFile(Location);
                    SessionUtility.DeleteFile(BackUpLocation);
                }

                m_path = null;
                m_name = null;
            }
        }

        /// <summary>
        /// Serializes the current DOM to a file.
        /// </summary>
        /// <param name="deleteAtDispose"><c>true</c> if the data should be deleted at the next dispose, do not serialize the data!
        ///      <c>false</c> otherwise.</param>
        /// <returns><c>true</c> if internal data can be persisted, <c>false</c> otherwise.</returns>
        private bool SaveData(bool deleteAtDispose)
        {
            if (m_document == null)
            {
                return false;
            }

            // The flag is set even if the write below fails.
            m_deleteAtDispose = deleteAtDispose;
            var retValue = SessionUtility.SaveData(Location, m_document.OuterXml);
            return retValue;
        }

        /// <summary>
        /// Creates the XML document and saves it on the file-system.
        /// </summary>
        /// <returns><c>true</c> if the DOM could be saved, otherwise <c>false</c>.</returns>
        private bool StoreXml()
        {
            // The document is built anew each time, so proxies removed from the dictionary
            // disappear from the file.
            m_document = new XmlDocument();
            var encodigDeclaration = m_document.CreateXmlDeclaration("1.0", Encoding.UTF8.BodyName, "no");
            m_document.AppendChild(encodigDeclaration);

            var root = m_document.CreateElement(SessionResources.Session);
            // The ID of the writing process lets EvaluateCrashedProjects tell a live session from
            // a crashed one.
            root.SetAttribute(SessionResources.ID, Process.GetCurrentProcess().Id.ToString(CultureInfo.InvariantCulture));
            root.SetAttribute(SessionResources.Backup, BackUpLocation);
            m_document.AppendChild(root);

            // store all proxies in the file
            foreach (var proxy in m_dtmProxies.Values)
            {
                root = m_document.CreateElement(SessionResources.DTM);
                // A proxy that declines to write itself is left out of the file.
                if (proxy.ModifyXml(root))
                {
                    var document = m_document.DocumentElement;
                    if (document != null)
                    {
                        document.AppendChild(root);
                    }
                }
            }

            // A normal store marks the file for deletion at dispose, so a clean shutdown leaves no
            // crash file.
            return SaveData(true);
        }

        /// <summary>
        /// Reads the file in location "m_path" with name "m_name".
        /// </summary>
        /// <param name="filename">The complete file path name, where the session is located.</param>
        private void ReadFile(string filename)
        {
            // check if file really exists
            if (!File.Exists(filename))
            {
                return;
            }

            var xPath = "/" + SessionResources.Session + "/" + SessionResources.DTM;

            m_document = new XmlDocument();
            m_document.Load(filename);
            var nodes = m_document.SelectNodes(xPath);
            if (nodes != null && nodes.Count > 0)
            {
                foreach (var node in nodes)
                {
                    var dtmRootElement = node as XmlElement;
                    if (dtmRootElement != null)
                    {
                        var proxy = new SessionDtmSubstitute(m_dtmProxies);
                        // Only substitutes that initialize from their element are assigned; others
                        // are dropped.
                        if (proxy.Initialize(dtmRootElement))
                        {
                            proxy.Assign();
                        }
                    }
                }
            }

            // update the process-id of the on-disk XML document to the
            // process-id of the current (new) process
            var root = m_document.DocumentElement;
            if (root != null)
            {
                // The restored file now carries this process's ID, so while this instance runs it
                // is no longer seen as crashed.
                root.SetAttribute(SessionResources.ID, Process.GetCurrentProcess().Id.ToString(CultureInfo.InvariantCulture));
            }
        }

        /// <summary>
        /// Gets the location with a properly file extension.
        /// </summary>
        /// <param name="name">The desired file name.</param>
        /// <param name="ending">The desired file extension.</param>
        /// <returns>A file path ending with the specified extension.</returns>
        private string GetLocation(string name, string ending)
        {
            // The name is empty for a new session until Location is set, giving "guid..xml".
            return m_path + m_guid + "." + name + "." + ending;
        }

        #endregion Methods
    }
}
