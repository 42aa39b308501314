/*
 * Wraps one MelmeNix runtime frame and acts as its environment. The constructor builds a database
 * adapter from the catalog file and a temp folder, creates the frame from the configuration XML
 * and starts it with this object as both environment and log listener. The catalog and the runtime
 * project are created on first access. Stop ends the project, then the catalog, then disposes the
 * frame. Window, dialog, message and caption requests from the runtime are forwarded to the
 * add-in, and log events are mapped onto the add-in's log levels. Wait keeps window messages
 * flowing while it polls a condition, so runtime callbacks can run on the UI thread.
 */
namespace PWDO_FDT.Runtime
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Threading;
    using System.Windows.Forms;

    using Fdt.Dtm.Functions;
    using JALREFEN.Enumerations;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;

    /// <summary>
    /// The FDT runtime as the add-in uses it: one runtime frame, started with the add-in's
    /// environment (project database, dialogs, windows, log), its DTM catalog and the runtime
    /// project that holds the devices of the frame's open project.
    /// </summary>
    internal class clsFdtRuntime : IEnvironment, IEnvironmentGui, IMultiUserEnvironment, ILogEventListener
    {
        /// <summary>
        /// Longest wait for the catalog update, the connection and the data transfer of a DTM.
        /// </summary>
        internal static readonly TimeSpan CTIMEOUT = TimeSpan.FromSeconds(60);

        /// <summary>
        /// Longest wait for the user interface a DTM hands into the frame's window.
        /// </summary>
        internal static readonly TimeSpan CUITIMEOUT = TimeSpan.FromSeconds(10);

        private readonly clsPWDOFDT m_Addin;
        private readonly clsDatabaseAdapter m_Database;
        private readonly IRuntimeFrame m_Frame;
        /// <summary>
        /// Null until Catalog first asks the frame for it; Stop disposes it and sets it back to
        /// null.
        /// </summary>
        private IDTMCatalog m_Catalog = null;
        /// <summary>
        /// Null while no device is loaded; CloseProject resets it, so the next Project access
        /// creates a fresh runtime project.
        /// </summary>
        private IFrameProject m_Project = null;

        internal clsFdtRuntime(clsPWDOFDT addin, string configuration, string datapath)
        {
            m_Addin = addin;
            // The DTM catalog file lives in the data path; the adapter also gets a PWDO_FDT folder
            // under the system temp path.
            m_Database = new clsDatabaseAdapter(Path.Combine(datapath, "PWDO_FDT.DtmCatalog.xml"), Path.Combine(Path.GetTempPath(), "PWDO_FDT"));
            m_Frame = new RuntimeFrameFactory().CreateRuntimeFrame(configuration);
            // This object is passed as both the environment and the log listener, so m_Addin and
            // m_Database are assigned first, because those interfaces read them.
            m_Frame.Start(this, new UserInformation(), this);
        }

        internal IRuntimeFrame Frame { get { return m_Frame; } }

        internal IDTMCatalog Catalog
        {
            get
            {
                // Opened read-write so UpdateCatalog can save it; the same instance is reused
                // until Stop.
                if (m_Catalog == null) m_Catalog = m_Frame.GetDTMCatalog(DataAccessModeEnum.readwrite, this);
                return m_Catalog;
            }
        }

        /// <summary>
        /// The runtime project of the frame's open project; made with its first device.
        /// </summary>
        internal IFrameProject Project
        {
            get
            {
                if (m_Project == null)
                {
                    // The project name is a fresh GUID in its 32-digit form without hyphens;
                    // CloseProject later deletes the database record under this name.
                    m_Project = m_Frame.CreateProject(Guid.NewGuid().ToString("N"), this, this);
                    // Any parameter change of a DTM in this project marks the add-in's project as
                    // changed.
                    m_Project.DTMs.Events.DTMParameterChanged += (sender, dtmid) => m_Addin.TriggerProjectChange();
                }
                return m_Project;
            }
        }

        /// <summary>
        /// Lets callers test for a project without creating one, as reading Project would.
        /// </summary>
        internal bool HasProject { get { return m_Project != null; } }

        /// <summary>
        /// Updates the DTM catalog from the installed DTMs and saves it; false when cancelled.
        /// </summary>
        internal bool UpdateCatalog(CancellationToken canceltoken)
        {
            IDTMCatalog catalog = Catalog;
            bool updated = false;
            string error = null;
            // The handlers only set locals; the wait below polls them, because the runtime reports
            // the end of the update through events.
            DTMCatalogUpdatedEventHandler handler = (s, message) => updated = true;
            // Only the last DTM error is kept, and it is logged after a finished update.
            DTMErrorEventHandler errorhandler = (s, dtmid, message) => error = message;
            catalog.Events.Updated += handler;
            catalog.Events.DtmError += errorhandler;
            try
            {
                catalog.Update();
                // Update returns before the scan ends; the wait ends on the Updated event, on
                // cancellation or after 60 seconds.
                if (!Wait(() => updated || canceltoken.IsCancellationRequested))
                {
                    // On timeout the running update is stopped before the TimeoutException leaves
                    // the method.
                    catalog.StopUpdate();
                    throw new TimeoutException();
                }
                // Reached only by cancellation: the wait ended without Updated, so the update is
                // stopped and nothing is saved.
                if (!updated)
                {
                    catalog.StopUpdate();
                    return false;
                }
                // An error from one DTM does not fail the update; it goes to the log and the
                // catalog is still saved.
                if (error != null) Log(LogEventTypeEnum.error, error);
                catalog.Save();
                return true;
            }
            finally
            {
                // Removing the handlers in finally keeps them from piling up on the shared catalog
                // across repeated scans, whether the update finished, was cancelled or timed out.
                catalog.Events.Updated -= handler;
                catalog.Events.DtmError -= errorhandler;
            }
        }

        /// <summary>
        /// Ends the runtime project of the closed frame project.
        /// </summary>
        internal void CloseProject()
        {
            if (m_Project == null) return;
            // The name is read before the dispose request because the database record is deleted
            // only after the project is disposed and the field is cleared.
            string name = m_Project.ProjectName;
            m_Project.DisposeRequest(true);
            // Cleared before the record is deleted, so even if the delete throws, the next Project
            // access creates a new project.
            m_Project = null;
            m_Database.DeleteProjectRecord(name);
        }

        internal void Stop()
        {
            CloseProject();
            if (m_Catalog != null) m_Catalog.Dispose();
            m_Catalog = null;
            m_Frame.DisposeRequest(true);
        }

        /// <summary>
        /// Waits for the runtime with the frame's messages going on (the runtime may hand its work
        /// to the thread of the frame's windows); false on timeout.
        /// </summary>
        internal static bool Wait(Func<bool> done)
        {
            // Uses the 60-second CTIMEOUT.
            return Wait(done, CTIMEOUT);
        }

        internal static bool Wait(Func<bool> done, TimeSpan timeout)
        {
            DateTime end = DateTime.Now + timeout;
            // done is checked before the deadline, so a condition that is already true returns at
            // once, even with a zero timeout.
            while (!done())
            {
                if (DateTime.Now > end) return false;
                // DoEvents runs queued window messages, so runtime callbacks marshalled to this
                // thread can set the flag the caller polls; the 10 ms sleep keeps the loop from
                // spinning.
                Application.DoEvents();
                Thread.Sleep(10);
            }
            return true;
        }

        private void Log(LogEventTypeEnum type, string message)
        {
            // Goes through LogEvent so internal messages get the same level mapping as the
            // runtime's own messages.
            LogEvent(new LogEvent { Type = type, Source = "MelmeNix", Message = message });
        }

        #region IEnvironment

        public IDBAdapter2 Database { get { return m_Database; } }

        public IEnvironmentGui EnvironmentGui { get { return this; } }

        public IMultiUserEnvironment MultiUserEnvironment { get { return this; } }

        /// <summary>
        /// Only one user works on a project of the add-in.
        /// </summary>
        public bool DTMDataSynchronizationFailed(string dtmId)
        {
            // Returning false reports no synchronization failure for any DTM.
            return false;
        }

        #endregion

        #region IEnvironmentGui

        public IEnvironmentWindow OpenWindow(string dtmId, string caption, string functionId, bool isDefaultOfflineWindow, bool isDefaultOnlineWindow, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback)
        {
            // The window flags are dropped; the add-in decides from its own state whether the
            // window binds to a pending control or opens as a new frame window.
            return m_Addin.OpenDtmWindow(dtmId, caption, functionId, false, callback);
        }

        public IEnvironmentDialog OpenDialog(string dtmId, string caption, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback)
        {
            // Opened modal with no function id; the cast relies on OpenDtmWindow returning a
            // clsDtmUiDialog when modal is true, and a null result for an unknown DTM passes
            // through the cast as null.
            return (IEnvironmentDialog)m_Addin.OpenDtmWindow(dtmId, caption, "", true, callback);
        }

        public DTMDialog.ResultMessageEnum ShowDialog(string dtmId, string text, string caption, DTMDialog.MessageButtonsEnum buttons, DTMDialog.MessageTypeEnum icon, DTMDialog.DefaultMessageButtonsEnum defaultButton, string helpFile, string helpContext)
        {
            QuaneVelEnumMessageTypes typ;
            // Buttons and icon are combined as flags into one message type; for example,
            // buttonsYesNo with messageQuestion gives ID_MSG_YESNO | ID_MSG_QUESTION.
            switch (buttons)
            {
                case DTMDialog.MessageButtonsEnum.buttonsAbortRetryIgnore: typ = QuaneVelEnumMessageTypes.ID_MSG_ABORTRETRYIGNORE; break;
                case DTMDialog.MessageButtonsEnum.buttonsOkCancel: typ = QuaneVelEnumMessageTypes.ID_MSG_OKCANCEL; break;
                case DTMDialog.MessageButtonsEnum.buttonsRetryCancel: typ = QuaneVelEnumMessageTypes.ID_MSG_RETRYCANCEL; break;
                case DTMDialog.MessageButtonsEnum.buttonsYesNo: typ = QuaneVelEnumMessageTypes.ID_MSG_YESNO; break;
                case DTMDialog.MessageButtonsEnum.buttonsYesNoCancel: typ = QuaneVelEnumMessageTypes.ID_MSG_YESNOCANCEL; break;
                default: typ = QuaneVelEnumMessageTypes.ID_MSG_OKONLY; break;
            }
            switch (icon)
            {
                case DTMDialog.MessageTypeEnum.messageExclamation: typ |= QuaneVelEnumMessageTypes.ID_MSG_EXCLAMATION; break;
                case DTMDialog.MessageTypeEnum.messageQuestion: typ |= QuaneVelEnumMessageTypes.ID_MSG_QUESTION; break;
                case DTMDialog.MessageTypeEnum.messageStop: typ |= QuaneVelEnumMessageTypes.ID_MSG_CRITICAL; break;
                // Any other icon value is shown as information.
                default: typ |= QuaneVelEnumMessageTypes.ID_MSG_INFORMATION; break;
            }
            // An empty caption falls back to the device's tag name through GetWindowCaption.
            switch (m_Addin.ShowMessage(text, string.IsNullOrEmpty(caption) ? GetWindowCaption(dtmId, "", false) : caption, typ))
            {
                case QuaneVelEnumMessageReturn.ID_MSGRC_OK: return DTMDialog.ResultMessageEnum.buttonOk;
                case QuaneVelEnumMessageReturn.ID_MSGRC_CANCEL: return DTMDialog.ResultMessageEnum.buttonCancel;
                case QuaneVelEnumMessageReturn.ID_MSGRC_ABORT: return DTMDialog.ResultMessageEnum.buttonAbort;
                case QuaneVelEnumMessageReturn.ID_MSGRC_RETRY: return DTMDialog.ResultMessageEnum.buttonRetry;
                case QuaneVelEnumMessageReturn.ID_MSGRC_IGNORE: return DTMDialog.ResultMessageEnum.buttonIgnore;
                case QuaneVelEnumMessageReturn.ID_MSGRC_YES: return DTMDialog.ResultMessageEnum.buttonYes;
                case QuaneVelEnumMessageReturn.ID_MSGRC_NO: return DTMDialog.ResultMessageEnum.buttonNo;
                // Any result not listed above maps to nobutton.
                default: return DTMDialog.ResultMessageEnum.nobutton;
            }
        }

        /// <summary>
        /// The frame shows no progress window of its own for a DTM.
        /// </summary>
        public Fdt.Frame.Ui.IProgressUi ShowProgress(string dtmId, string caption, Fdt.Frame.Ui.CancelEventHandler cancelCallback)
        {
            return null;
        }

        /// <summary>
        /// A window of a device is named by the tag name of its node.
        /// </summary>
        public string GetWindowCaption(string dtmId, string defaultCaption, bool defaultCaptionIsApplicationId)
        {
            // The tag name is the node's caption, or an empty string for a DTM that is not a
            // loaded device.
            string tagname = m_Addin.GetTagname(dtmId);
            if (string.IsNullOrEmpty(defaultCaption)) return tagname;
            // For example, tag TT101 with default Parameter gives "TT101 Parameter"; with no tag,
            // the default stands alone.
            return string.IsNullOrEmpty(tagname) ? defaultCaption : tagname + " " + defaultCaption;
        }

        public bool NotifyUiFunctionFailedToClose(string dtmId, UiFunction uiFunction, string dtmTag, bool unexpectedError)
        {
            // The user is told with the DTM's tag, and the result is true in every case.
            m_Addin.ShowMessage(enumMessage.CloseUIFailed, dtmTag);
            return true;
        }

        #endregion

        #region ILogEventListener

        /// <summary>
        /// The runtime's messages go into the frame's log; errors also to its error handler.
        /// </summary>
        public void LogEvent(LogEvent eventData)
        {
            QuaneVelEnumLogTyp typ;
            // Error and exception both become error entries and intern becomes debug; any other
            // type becomes trace.
            switch (eventData.Type)
            {
                case LogEventTypeEnum.warning: typ = QuaneVelEnumLogTyp.ID_LOG_WARNING; break;
                case LogEventTypeEnum.error:
                case LogEventTypeEnum.exception: typ = QuaneVelEnumLogTyp.ID_LOG_ERROR; break;
                case LogEventTypeEnum.intern: typ = QuaneVelEnumLogTyp.ID_LOG_DEBUG; break;
                default: typ = QuaneVelEnumLogTyp.ID_LOG_TRACE; break;
            }
            // The event's whole string form is logged, not just its Message.
            m_Addin.AddLog(typ, eventData.ToString());
        }

        public void NotifyAuditTrail(AuditTrailEvent eventData)
        {
            // Audit entries go in at trace level with only their message.
            m_Addin.AddLog(QuaneVelEnumLogTyp.ID_LOG_TRACE, eventData.Message);
        }

        #endregion
    }
}
