/*
 * Maintains the list of available update packages and runs download, pause, discard, install and
 * refresh requests for them. At construction the saved server description is read from the data
 * folder. Refresh downloads the description from a configured server address, loads the nested
 * download and install descriptions, stamps a local state item on it and saves it. SetServer swaps
 * in new server data under m_LockObject, carries over local file associations from the previous
 * data, and rebuilds the info items that GetUpdateInfo and Collection return. Each public Begin
 * method packs its package and a fresh async result into a parameter object for
 * AsyncResultFactory.StartAction. The matching Action method completes that result with a value or
 * an exception, and the End method collects it.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;


using System.IO;
using System.Threading;


using System.Runtime.ExceptionServices;

using JALREFEN.Exceptions;
using JALREFEN.Interfaces;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;

using PWUtil5;

using SOLRIREL.UpdateManager.Classes;
using SOLRIREL.UpdateManager.Classes.Data;
using SOLRIREL.UpdateManager.Classes.Data.DataItem;
using SOLRIREL.UpdateManager.Classes.Data.DataFile;
using SOLRIREL.UpdateManager.Classes.General;

namespace SOLRIREL.UpdateManager
{
    /// <summary>
    /// Implements the update manager interface on top of clsPWBase; downloaders live in
    /// m_DownloaderList, keyed by local file id, and installs are serialized through
    /// m_ActionLockObject.
    /// </summary>
    public class clsPWUpdateManager : clsPWBase, IQuaneVelUpdateManager, IQuaneVelDescriptor
    {
        /// <summary>
        /// Milliseconds ActionInstall waits for m_ActionLockObject before it reports that another
        /// function is running.
        /// </summary>
        private const int CLOCKTIMEOUT = 1000;

        #region Variablen

        /// <summary>
        /// Guards replacement and saving of m_Server, the rebuild of m_UpdateInfoList, and
        /// subscription to the StateProgressChanged event.
        /// </summary>
        private object m_LockObject = new object();
        /// <summary>
        /// Held for the whole run of an install, so that only one install runs at a time.
        /// </summary>
        private object m_ActionLockObject = new object();
        /// <summary>
        /// Text describing the install that holds m_ActionLockObject, e.g. "Install &lt;name&gt;";
        /// it is only read to build the busy message.
        /// </summary>
        private String m_LockedAction = "";

        private IQuaneVelKernel m_SOLRIREL = null;
        /// <summary>
        /// Holds one wrapper per download item of every server in m_Server; SetServer rebuilds it
        /// from scratch.
        /// </summary>
        private List<clsUpdateInfoItem> m_UpdateInfoList = new List<clsUpdateInfoItem>();

        /// <summary>
        /// Folder that holds the saved server description file quanevel.pwupd.
        /// </summary>
        private string m_DataPath = "";
        /// <summary>
        /// Subfolder "Files" of the data path; the download actions and DoRefresh create it on
        /// demand.
        /// </summary>
        private string m_LocalCachePath = "";
        /// <summary>
        /// Stays null until a saved file has been read or a refresh has loaded data; LastUpdate
        /// returns null while it is null.
        /// </summary>
        private clsDataFileServer m_Server = null;


        /// <summary>
        /// The dictionary doubles as its own lock. The start, pause and discard actions each create
        /// an entry for a file id the first time they see it, and Dispose disposes and removes all
        /// entries.
        /// </summary>
        private Dictionary<string, clsDownloader> m_DownloaderList = new Dictionary<string, clsDownloader>();
        #endregion

        #region Construktor


        /// <summary>
        /// The paths resolve to &lt;common settings&gt;/UpdateManager and &lt;common
        /// settings&gt;/UpdateManager/Files, where the first part comes from the kernel's system
        /// information.
        /// </summary>
        public clsPWUpdateManager(IQuaneVelKernel solrirel)
        {
            m_SOLRIREL = solrirel;

            m_DataPath = Path.Combine(m_SOLRIREL.UserInterface.SystemInformation.CommonAppSettingsPath, "UpdateManager");
            m_LocalCachePath = Path.Combine(m_DataPath, "Files");

            // Load Server
            AsyncResultFactory.StartAction(ActionReadAvailableUpdates);

            // The registry value UpdateManagerHttpLog, defaulting to an empty string, is passed as
            // is to the HTTP helper's log writer setting.
            clsHttpHelper.SetLogWriter(clsRegistry.GetRegValue( m_SOLRIREL.UserInterface.SystemInformation.KeySettings, "", "", "UpdateManagerHttpLog", "").ToString());
        }
        /// <summary>
        /// Takes the downloader lock, so a start, pause or discard action cannot add a downloader
        /// while the existing ones are disposed and the dictionary is emptied.
        /// </summary>
        protected override bool Dispose(bool disposing)
        {
            lock (m_DownloaderList)
            {
                m_SOLRIREL = null;

                foreach (KeyValuePair<String, clsDownloader> kvp in m_DownloaderList)
                {
                    kvp.Value.Dispose();
                }

                m_DownloaderList.Clear();
            }

            return base.Dispose(disposing);
        }


         #endregion

        #region Local Data

        /// <summary>
        /// Reads the saved description file if it exists and installs it without saving it again.
        /// If the file is missing, m_Server stays null; errors only go to PWDebug.
        /// </summary>
        private void ActionReadAvailableUpdates(object state)
        {
            try
            {
                PWDebug.TraceIn();

                string Filename = Path.Combine(m_DataPath, "quanevel.pwupd");

                if (File.Exists(Filename))
                {
                    clsDataFileServer file = new clsDataFileServer(this);

                    // The LocalFile flag marks the data as read from disk rather than from the
                    // server.
                    file.LocalFile = true;
                    file.LoadData(Filename);

                    // saveflag false because the data just came from the same file it would be
                    // written to.
                    SetServer(file, false);
                }

                PWDebug.TraceOut();

            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Writes the current server data to the data folder; does nothing while no server data is
        /// loaded.
        /// </summary>
        internal void SaveServerFile()
        {
            lock (m_LockObject)
            {
                if (m_Server != null) { m_Server.SaveDataToFile(m_DataPath); }
            }
        }

        /// <summary>
        /// When older data exists, each new server item is matched to an old one by Id before the
        /// swap. If the new item's local state records an error, the old download items are added
        /// to it so the previous packages remain listed. Otherwise each new download item takes the
        /// LocalFileId of the old download item with the same Id. Example: old download "A" with
        /// LocalFileId "X" and new download "A" gives the new "A" the id "X", which keeps it tied
        /// to the cached files and to the downloader keyed by "X".
        /// </summary>
        private void SetServer(clsDataFileServer server, Boolean saveflag = false)
        {
            lock (m_LockObject)
            {
                // Refresh Informationen von der Zustandsdatei übernehmen
                if (m_Server != null)
                {

                    IList<clsDataItemServer> nserver = server.GetItems<clsDataItemServer>();
                    IList<clsDataItemServer> oserver = m_Server.GetItems<clsDataItemServer>();

                    foreach (clsDataItemServer n in nserver)
                    {
                        foreach (clsDataItemServer o in oserver)
                        {
                            if (n.Id == o.Id)
                            {
                                if (n.GetItem<clsDataItemLocalState>().LastError != "")
                                {
                                    foreach (clsDataItemDownloadItem i in o.GetItems<clsDataItemDownloadItem>())
                                    {
                                        n.ItemList.Add(i.Id, i);
                                    }
                                    // Skips the LocalFileId carry-over for this pair, because the
                                    // old download items were added instead.
                                    continue;
                                }

                                IList<clsDataItemDownloadItem> ndownloads = n.GetItems<clsDataItemDownloadItem>();
                                IList<clsDataItemDownloadItem> odownloads = o.GetItems<clsDataItemDownloadItem>();

                                foreach (clsDataItemDownloadItem nd in ndownloads)
                                {
                                    foreach (clsDataItemDownloadItem od in odownloads)
                                    {
                                        if (nd.Id == od.Id)
                                        {
                                            nd.LocalFileId = od.LocalFileId;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }


                // Gathers the download items of all servers before the swap. The info list is then
                // rebuilt with new wrapper objects, so wrappers handed out earlier are not part of
                // the new list.
                IList<clsDataItemServer> allserver = server.GetItems<clsDataItemServer>();
                List<clsDataItemDownloadItem> alldownloadItems = new List<clsDataItemDownloadItem>();

                foreach (clsDataItemServer s in allserver)
                {
                    alldownloadItems.AddRange(s.GetItems<clsDataItemDownloadItem>());
                }

                m_Server = server;
                m_UpdateInfoList.Clear();

                foreach (clsDataItemDownloadItem di in alldownloadItems)
                {
                    m_UpdateInfoList.Add(new clsUpdateInfoItem(di));
                }

                // Only DoRefresh passes true, so refreshed data is persisted and can be read back
                // by the next construction.
                if (saveflag)
                {
                    m_Server.SaveDataToFile(m_DataPath);
                }
            }

        }


        #endregion

        #region Internal Interface

        /// <summary>
        /// Copies the delegate into a local first, so an unsubscribe between the null check and the
        /// call cannot leave it null. The item is passed as sender, with empty event args.
        /// </summary>
        internal void TriggerStateProgressChange(clsUpdateInfoItem item)
        {
            var handler = m_StateProgressChanged;
            if (handler != null) { handler(item, new QuaneVelEventBaseArgs()); }
        }

        public string LocalCachePath
        {
            get
            {
                return m_LocalCachePath;
            }
        }

        internal  IQuaneVelKernel SOLRIREL  { get { return m_SOLRIREL; } }

        #endregion

        #region IQuaneVelUpdateManager Members

        /// <summary>
        /// ToArray takes a snapshot, so a later SetServer rebuild does not change the returned
        /// collection; each call builds a new list.
        /// </summary>
        ReadOnlyCollection<IQuaneVelUpdateInfo> IQuaneVelUpdateManager.Collection
        {
            get
            {
                return new ReadOnlyCollection<IQuaneVelUpdateInfo>(
                    (from o in m_UpdateInfoList.ToArray() select (IQuaneVelUpdateInfo)o).ToList<IQuaneVelUpdateInfo>()
                    );
            }
        }




        /// <summary>
        /// The state is the parameter object built by BeginDiscardPackageDownload, holding an
        /// AsyncResult&lt;bool&gt; and the package. Errors inside the inner try complete that
        /// result with the exception. The outer catch only reports to PWDebug and does not complete
        /// the result.
        /// </summary>
        private void ActionDiscardDownload(object state)
        {
            try
            {
                PWDebug.TraceIn();

                ActionParameterResult1<IQuaneVelUpdateInfo> cp = (ActionParameterResult1<IQuaneVelUpdateInfo>)state;
                AsyncResult<bool> res = (AsyncResult<bool>)cp.AsyncResult;

                Exception excp = null;

                IQuaneVelUpdateInfo iItem = cp.Result1;

                bool resultvalue = false;

                try
                {
                    clsUpdateInfoItem item = iItem as clsUpdateInfoItem;

                    if (item == null) { throw new Exception("ActionStartResumeDownload invalid IQuaneVelUpdateInfo package."); }

                    // prüfen ob das Verzeichnis exsistiert wenn nicht neu erstellen

                    if (!Directory.Exists(m_LocalCachePath)) { Directory.CreateDirectory(m_LocalCachePath); }

                    // Called before LocalFileId is read as the dictionary key below.
                    item.DownloadItem.InitializeLocalInstallItem();

                    clsDownloader downloader = null;
                    // Looks up the downloader for this file id or creates and registers one, so
                    // repeated requests for the same file share a single downloader.
                    lock (m_DownloaderList)
                    {
                        if (m_DownloaderList.ContainsKey(item.DownloadItem.LocalFileId))
                        {
                            downloader = m_DownloaderList[item.DownloadItem.LocalFileId];
                        }
                        else
                        {
                            downloader = new clsDownloader(item);
                            m_DownloaderList.Add(item.DownloadItem.LocalFileId, downloader);
                        }

                        if (downloader != null)
                        {
                            // Every downloader, including the target, is paused while the discard
                            // runs inside the dictionary lock. Afterwards all of them are set
                            // unpaused, whatever their earlier Paused value.
                            foreach (KeyValuePair<String, clsDownloader> kvp in m_DownloaderList)
                            {
                                kvp.Value.Paused = true;
                            }
                            downloader.DiscardDownload();
                            foreach (KeyValuePair<String, clsDownloader> kvp in m_DownloaderList)
                            {
                                kvp.Value.Paused = false;
                            }
                        }
                    }
                    // Reaching here means the discard returned without an exception; the result is
                    // then true.
                    resultvalue = true;
                }
                catch ( Exception ex)
                {
                    excp = ex;
                }

                if (excp != null)
                {
                    PWDebug.ShowException(excp);
                    res.SetAsCompleted(excp, false);
                }
                else
                {
                    res.SetAsCompleted(resultvalue, false);
                }

                PWDebug.TraceOut();

            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Passes an empty string and the package along with a new boolean async result, and runs
        /// ActionDiscardDownload through StartAction.
        /// </summary>
        public IAsyncResult BeginDiscardPackageDownload(IQuaneVelUpdateInfo package, AsyncCallback callback, Object state)
        {
            return AsyncResultFactory.StartAction(
              new ActionParameterResult1<IQuaneVelUpdateInfo>(new AsyncResult<Boolean>(callback, state), "", package),
              ActionDiscardDownload);
        }

        public Boolean EndDiscardPackageDownload(IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }

        /// <summary>
        /// Uses the descriptor's Id, or the DTMId when the descriptor is a catalogue node. The type
        /// is created with new and so is the enum's zero value, meaning this lookup always searches
        /// for that type.
        /// </summary>
        IQuaneVelUpdateInfo IQuaneVelUpdateManager.GetUpdateInfo(IQuaneVelDescriptor sourceobject)
        {

            string id = sourceobject.Id;
            QuaneVelEnumUpdateInfoType type = new QuaneVelEnumUpdateInfoType();

            if ((sourceobject as IQuaneVelCatalogueNode) != null)
            {
                IQuaneVelCatalogueNode pwcatNode = sourceobject as IQuaneVelCatalogueNode;
                id = pwcatNode.DTMId;
            }

            return GetUpdateInfo(type, id);
        }

        /// <summary>
        /// Linear search that returns the first item whose type and TypeId both match, or null when
        /// none does. It reads the list without taking m_LockObject.
        /// </summary>
        public IQuaneVelUpdateInfo GetUpdateInfo(QuaneVelEnumUpdateInfoType infotype, string id)
        {
            IQuaneVelUpdateInfo newUI = null;

            foreach (clsUpdateInfoItem ui in m_UpdateInfoList)
            {
                if ((ui.UpdateInfoType == infotype) && (id == ui.TypeId))
                {
                    newUI = ui;
                    break;
                }
            }
            return newUI;
        }

        /// <summary>
        /// Null when no server data is loaded or the data carries no local state item; otherwise
        /// the time stored in that item.
        /// </summary>
        public DateTime? LastUpdate
        {
            get
            {
                DateTime? lastupdate = null;
                if (m_Server != null)
                {
                    clsDataItemLocalState localstate = m_Server.GetItem<clsDataItemLocalState>();
                    if (localstate != null)
                    {
                        lastupdate = localstate.LastUpdate;
                    }
                }
                return lastupdate;
            }
        }

        /// <summary>
        /// Waits up to CLOCKTIMEOUT for the install lock. If another install holds it, the result
        /// is completed with an already-running exception that names m_LockedAction. A package that
        /// is not a clsUpdateInfoItem fails without touching the lock.
        /// </summary>
        private void ActionInstall(object state)
        {
            try
            {
                PWDebug.TraceIn();

                ActionParameterResult1<IQuaneVelUpdateInfo> cp = (ActionParameterResult1<IQuaneVelUpdateInfo>)state;
                AsyncResultNoResult res = (AsyncResultNoResult)cp.AsyncResult;

                Exception returnexcp = null;

                clsUpdateInfoItem item = cp.Result1 as clsUpdateInfoItem;
                if (item == null)
                {
                    returnexcp = new QuaneVelException("Invalid QuaneVelUpdateInfo object");
                }
                else if (Monitor.TryEnter(m_ActionLockObject, CLOCKTIMEOUT))
                {
                    m_LockedAction = "Install <" + item.Name + ">";
                    try
                    {
                        // The using block disposes the installer even when Start throws.
                        using (clsInstaller installer = new clsInstaller(item))
                        {
                            installer.Start();
                        }
                    }
                    catch (Exception ex)
                    {
                        // Catching every exception here guarantees that the Monitor.Exit below is
                        // reached.
                        returnexcp = ex;
                    }
                    Monitor.Exit(m_ActionLockObject);
                }
                else
                {
                    returnexcp = new QuaneVelExceptionFunctionAlreadyRunning("Function <" + m_LockedAction + "> currently active.");
                }

                if (returnexcp != null)
                {
                    res.SetAsCompleted(returnexcp, false);
                }
                else
                {
                    // Success completes the no-result async result with a null exception.
                    res.SetAsCompleted(null, false);
                }
                PWDebug.TraceOut();

            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        public IAsyncResult BeginInstall(IQuaneVelUpdateInfo package, AsyncCallback callback, Object state)
        {
            return AsyncResultFactory.StartAction(
              new ActionParameterResult1<IQuaneVelUpdateInfo>(new AsyncResultNoResult(callback, state), "", package),
              ActionInstall);
        }

        public void EndInstall(IAsyncResult asyncResult)
        {
            AsyncResultFactory.EndAction(asyncResult);
        }

        /// <summary>
        /// Unlike start and discard, this neither creates the cache folder nor pauses the other
        /// downloaders; a pause for a file with no downloader creates and registers one first.
        /// </summary>
        private void ActionPauseDownload(object state)
        {
            try
            {
                PWDebug.TraceIn();
                ActionParameterResult1<IQuaneVelUpdateInfo> cp = (ActionParameterResult1<IQuaneVelUpdateInfo>)state;
                AsyncResult<bool> res = (AsyncResult<bool>)cp.AsyncResult;

                Exception excp = null;

                IQuaneVelUpdateInfo iItem = cp.Result1;

                Boolean resultvalue = false;

                try
                {
                    clsUpdateInfoItem item = iItem as clsUpdateInfoItem;

                    if (item == null) { throw new Exception("ActionPauseDownload invalid IQuaneVelUpdateInfo package."); }

                    item.DownloadItem.InitializeLocalInstallItem();

                    clsDownloader downloader = null;
                    lock (m_DownloaderList)
                    {
                        if (m_DownloaderList.ContainsKey(item.DownloadItem.LocalFileId))
                        {
                            downloader = m_DownloaderList[item.DownloadItem.LocalFileId];
                        }
                        else
                        {
                            downloader = new clsDownloader(item);
                            m_DownloaderList.Add(item.DownloadItem.LocalFileId, downloader);
                        }

                        downloader.PauseDownload();
                    }
                    resultvalue = true;
                }
                catch (Exception ex)
                {
                    excp = ex;
                }

                if (excp != null)
                {
                    PWDebug.ShowException(excp);
                    res.SetAsCompleted(excp, false);
                }
                else
                {
                    res.SetAsCompleted(resultvalue, false);
                }

                PWDebug.TraceOut();

            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        public IAsyncResult BeginPauseDownload(IQuaneVelUpdateInfo package, AsyncCallback callback, Object state)
        {
            return AsyncResultFactory.StartAction(
              new ActionParameterResult1<IQuaneVelUpdateInfo>(new AsyncResult<Boolean>(callback, state), "", package),
              ActionPauseDownload);
        }

        public Boolean EndPauseDownload(IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }

        /// <summary>
        /// Result1 carries the verbose flag from BeginRefresh. When it is true, DoRefresh runs as
        /// the progress window's callback. When it is false, DoRefresh runs directly with null
        /// args, so its errors are thrown and captured here.
        /// </summary>
        private void ActionRefresh(object state)
        {
            try
            {
                PWDebug.TraceIn();

                ActionParameterResult1<Boolean> rs = (ActionParameterResult1<Boolean>)state;
                AsyncResult<bool> res = (AsyncResult<bool>)rs.AsyncResult;

                Exception excp = null;

                Boolean useui = rs.Result1;

                try
                {
                    if (useui)
                    {
                        // A null async result from the window call is treated as a failure to show
                        // the window.
                        IAsyncResult progressres = m_SOLRIREL.UserInterface.BeginShowProgressWindow(clsGuid.GetGuid(),this, "Refresh Updatelist", DoRefresh, null, null);
                        if (progressres == null)
                        {
                            excp = new Exception("Failed to show progress window");
                        }
                        else
                        {
                            m_SOLRIREL.UserInterface.EndShowProgressWindow(progressres);
                        }
                    }
                    else
                    {
                        DoRefresh(this, null);
                    }
                }
                catch (Exception ex)
                {
                    excp = ex;
                }

                if (excp != null)
                {
                    PWDebug.ShowException(excp);
                    res.SetAsCompleted(excp, false);
                }
                else
                {
                    // In the UI path, DoRefresh shows its collected errors, including a user
                    // cancel, in a message box instead of throwing, so the result still completes
                    // with true.
                    res.SetAsCompleted(true, false);
                }

                PWDebug.TraceOut();

            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Progress is budgeted as 10 for fetching the main file, 40 for the server sub-files and
        /// 50 shared among servers. The 50 is split with integer division: with 2 servers each adds
        /// 25, reaching 10, 50, 75, 100, while with 3 servers each adds 16 and the bar ends at 98.
        /// With no servers the loop is skipped, so no division by zero occurs.
        /// </summary>
        private void DoRefresh(object source, QuaneVelEventWindowArgs e)
        {
            Exception LastException = null;

            IQuaneVelWindow1 pwin = null;
            float pline = 0;

            if (e != null)
            {
                pwin = (IQuaneVelWindow1)e.Window;
            }


            // prüfen ob das Datenverzeichnis exsistiert wenn nicht neu erstellen

            if (!Directory.Exists(m_DataPath)) { Directory.CreateDirectory(m_DataPath); }

            // prüfen ob das Datenverzeichnis exsistiert wenn nicht neu erstellen

            if (!Directory.Exists(m_LocalCachePath)) { Directory.CreateDirectory(m_LocalCachePath); }

            clsDataFileServer serverfile = null;

            // The server address comes from the registry value UpdateManagerServer, with a
            // built-in default address.
            string server = clsRegistry.GetRegValue(m_SOLRIREL.UserInterface.SystemInformation.KeySettings, "", "", "UpdateManagerServer", "http://www.updates.example/quanevel/quanevel.pwupd").ToString();

            if (pwin != null)
            {
                pline += 10;
                pwin.BeginProgress(pline, "Load Information file from QuaneVel server", null, null);
                // Cancellation is only noticed at these progress points, never in the middle of a
                // load.
                if (pwin.ProgressCancellationToken.IsCancellationRequested)
                {
                    LastException = new QuaneVelExceptionUserCancel();
                }
            }

            if (LastException == null)
            {
                try
                {
                    serverfile = clsDataFileBase.FactoryLoadFromServer<clsDataFileServer>(this, server);
                }
                catch (Exception ex)
                {
                    // On failure serverfile stays null, so the current server data stays unchanged
                    // and only this error is reported.
                    LastException = new Exception("Failed to load: <" + server + "> Error: " + ex.Message);
                }
            }

            if (serverfile != null)
            {
                Exception loaderrorexception = null;

                try
                {
                    // Loads each server item's download description, given the window, the current
                    // position and 40, the span set aside for this step.
                    clsDataFileBase.FactoryLoadSubStructureFromServer<clsDataItemServer, clsDataFileDownloadItem>(serverfile, pwin, pline, 40);

                    pline += 40;

                    IList<clsDataItemServer> sitems = serverfile.GetItems<clsDataItemServer>();
                    foreach (clsDataItemServer sitem in sitems)
                    {
                        pline += (50 / sitems.Count);



                        // The Uri is only used for its host in the status text; an address that is
                        // not a valid URI throws, and that exception is recorded as a load error.
                        Uri serveruri = new Uri(sitem.GetItem<clsDataItemFile>().Address);

                        int itemcounter = 0;
                        IList<clsDataItemDownloadItem> items = sitem.GetItems<clsDataItemDownloadItem>();
                        // "%s" is a placeholder replaced by the running counter, e.g. "(3/7)" for
                        // the third of seven items.
                        string statustxt = "Read information from " + serveruri.Host + " (%s/" + items.Count + ")";
                        foreach (clsDataItemDownloadItem ditem in items)
                        {
                            itemcounter++;

                            if (pwin != null)
                            {
                                pwin.BeginProgress(pline, statustxt.Replace("%s", itemcounter.ToString()), null, null);
                                if (pwin.ProgressCancellationToken.IsCancellationRequested)
                                {
                                    LastException = new QuaneVelExceptionUserCancel();
                                    // This break leaves only the inner loop. For each later server
                                    // the check runs again on its first item, so no more install
                                    // descriptions are loaded.
                                    break;
                                }
                            }

                            if (LastException != null)
                            {
                                break;
                            }

                            // Loads the install descriptions for one download item without a
                            // progress window.
                            clsDataFileBase.FactoryLoadSubStructureFromServer<clsDataItemDownloadItem, clsDataFileInstallItem>(sitem, null, 0, 100);
                        }
                    }
                }
                catch (QuaneVelExceptionUserCancel ex)
                {
                    LastException = ex;
                }
                catch (Exception ex)
                {
                    loaderrorexception = ex;
                }

                // Refreshzeitpunkt in das Dokument einfügen
                serverfile.SetItem(new clsDataItemLocalState(this, null, loaderrorexception), null);

                // The partly or fully loaded data is installed and saved even after a cancel or a
                // load error, together with the local state that records the error.
                SetServer(serverfile, true);

            }


            // With a window (e != null) the error is shown in a message box; otherwise it is
            // thrown to ActionRefresh, which completes the async result with it.
            if (LastException != null)
            {
                if (e != null)
                {
                    IAsyncResult msgboxres = m_SOLRIREL.UserInterface.BeginShowMessageBox(clsGuid.GetGuid(), this, LastException.Message, "Read Update information",
                                                                                  QuaneVelEnumMessageTypes.ID_MSG_OKONLY, null, null);
                    if (msgboxres != null)
                    {
                        m_SOLRIREL.UserInterface.EndShowMessageBox(msgboxres);
                    }
                }
                else
                {
                    throw LastException;
                }
            }

            // Closes the progress window once the refresh has finished.
            if (pwin != null) { pwin.BeginUnload(clsGuid.GetGuid(), null, null); }
        }

        /// <summary>
        /// verbose selects the progress-window path in ActionRefresh.
        /// </summary>
        public IAsyncResult BeginRefresh(bool verbose, AsyncCallback callback, Object state)
        {
            return AsyncResultFactory.StartAction(
              new ActionParameterResult1<bool>(new AsyncResult<Boolean>(callback, state), "", verbose),
              ActionRefresh);
        }

        public bool EndRefresh(IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }

        /// <summary>
        /// Creates the cache folder if needed, then reuses or creates the file's downloader. Under
        /// the dictionary lock every downloader is paused while the target starts or resumes, and
        /// then all of them are set unpaused.
        /// </summary>
        private void ActionStartResumeDownload(object state)
        {
            try
            {
                PWDebug.TraceIn();
                ActionParameterResult1<IQuaneVelUpdateInfo> cp = (ActionParameterResult1<IQuaneVelUpdateInfo>)state;
                AsyncResult<bool> res = (AsyncResult<bool>)cp.AsyncResult;

                Exception excp = null;

                IQuaneVelUpdateInfo iItem = cp.Result1;

                Boolean resultvalue = false;

                try
                {
                    clsUpdateInfoItem item = iItem as clsUpdateInfoItem;

                    if (item == null) { throw new Exception("ActionStartResumeDownload invalid IQuaneVelUpdateInfo package."); }

                    // prüfen ob das Verzeichnis exsistiert wenn nicht neu erstellen

                    if (!Directory.Exists(m_LocalCachePath)) { Directory.CreateDirectory(m_LocalCachePath); }

                    item.DownloadItem.InitializeLocalInstallItem();

                    clsDownloader downloader = null;
                    lock (m_DownloaderList)
                    {
                        if (m_DownloaderList.ContainsKey(item.DownloadItem.LocalFileId))
                        {
                            downloader = m_DownloaderList[item.DownloadItem.LocalFileId];
                        }
                        else
                        {
                            downloader = new clsDownloader(item);
                            m_DownloaderList.Add(item.DownloadItem.LocalFileId, downloader);
                        }

                        foreach (KeyValuePair<String, clsDownloader> kvp in m_DownloaderList)
                        {
                            kvp.Value.Paused = true;
                        }
                        downloader.StartResumeDownload();
                        foreach (KeyValuePair<String, clsDownloader> kvp in m_DownloaderList)
                        {
                            kvp.Value.Paused = false;
                        }
                    }
                    resultvalue = true;
                }
                catch (Exception ex)
                {
                    excp = ex;
                }

                if (excp != null)
                {
                    PWDebug.ShowException(excp);
                    res.SetAsCompleted(excp, false);
                }
                else
                {
                    res.SetAsCompleted(resultvalue, false);
                }

                PWDebug.TraceOut();

            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        public IAsyncResult BeginStartResumeDownload(IQuaneVelUpdateInfo package, AsyncCallback callback, Object state)
        {
            return AsyncResultFactory.StartAction(
              new ActionParameterResult1<IQuaneVelUpdateInfo>(new AsyncResult<Boolean>(callback, state), "", package),
              ActionStartResumeDownload);
        }

        public Boolean EndStartResumeDownload(IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }

        #endregion

        #region Events


        /// <summary>
        /// Backing delegate for StateProgressChanged. Add and remove run under m_LockObject, while
        /// TriggerStateProgressChange raises it from a local copy without locking.
        /// </summary>
        private EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> m_StateProgressChanged;
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> IQuaneVelUpdateManager.StateProgressChanged
        {
            add
            {
                lock (m_LockObject) { m_StateProgressChanged += value; }
            }
            remove
            {
                lock (m_LockObject) { m_StateProgressChanged -= value; }
            }
        }

        #endregion


    }
}
