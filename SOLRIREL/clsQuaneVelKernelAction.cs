/*
 * Carries out the project commands new, open, open template, save and save template, and the
 * device catalogue scan. Each is a Begin method that does all its work before it returns, paired
 * with an End method that reads the bool result through clsAsyncAction. New and open first go
 * through CloseCurrentProject, which may save the changed project via SaveProject, then empty the
 * project with ClearProject and load or name the next one. Each project command catches its
 * failure and hands it to Finish, which turns a user cancel into a plain false and any other error
 * into a logged error, a message box or a thrown exception, depending on the error mode. A missing
 * file name is asked for with AskFileName, whose empty answer stands for cancel.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Exceptions;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using PWUtil5;
using SOLRIREL.Catalogue;
using SOLRIREL.Clipboard;
using SOLRIREL.Database;
using SOLRIREL.General;
using SOLRIREL.Log;
using SOLRIREL.Plant;
using SOLRIREL.Project;

namespace SOLRIREL
{
    /// <summary>
    /// The project actions of the File menu and the device catalogue scan. A changed project is
    /// saved, dropped or asked about (QuaneVelEnumSaveMode) before another one replaces it. A
    /// failure is added to the error handler and, with QuaneVelEnumErrorMode.ID_VERBOSE, shown to
    /// the user; with ID_THROW the End method throws it; the End method returns false otherwise.
    /// </summary>
    public partial class clsQuaneVelKernel : IQuaneVelAction
    {
        /// <summary>
        /// Filters in the label|pattern pairs of a WinForms FileDialog. The dialog starts on the
        /// first pair, so PW6 (or TP6) is preselected and the PW5/TP5 pair and all files are the
        /// other choices.
        /// </summary>
        private const string CPROJECTFILTER = "QuaneVel Projekt (*.PW6)|*.PW6|QuaneVel 5 Projekt (*.PW5)|*.PW5|Alle Dateien (*.*)|*.*";
        private const string CTEMPLATEFILTER = "QuaneVel Projektvorlage (*.TP6)|*.TP6|QuaneVel 5 Projektvorlage (*.TP5)|*.TP5|Alle Dateien (*.*)|*.*";
        /// <summary>
        /// Title of every message box shown through ShowMessage.
        /// </summary>
        private const string CMESSAGETITLE = "QuaneVel";

        #region Events

        public event EventHandler<QuaneVelEventBeforeActionProjectArgs> BeforeNewProjectEvent;
        public event EventHandler<QuaneVelEventActionProjectArgs> NewProjectEvent;
        public event EventHandler<QuaneVelEventBeforeActionProjectArgs> BeforeOpenProjectEvent;
        public event EventHandler<QuaneVelEventActionProjectArgs> OpenProjectEvent;
        public event EventHandler<QuaneVelEventBeforeActionProjectSaveArgs> BeforeSaveProjectEvent;
        public event EventHandler<QuaneVelEventActionProjectSaveArgs> SaveProjectEvent;
        public event EventHandler<QuaneVelEventCancelBaseArgs> ScanDeviceCatalogueValidEvent;
        public event EventHandler<QuaneVelEventBeforeActionBaseArgs> BeforeScanDeviceCatalogueEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> ScanDeviceCatalogueEvent;
        public event EventHandler<QuaneVelEventActionProjectArgs> KillSaveCopyEvent;

        #endregion

        #region New

        /// <summary>
        /// Short form that reports failures to the user in a message box (ID_VERBOSE).
        /// </summary>
        public IAsyncResult BeginNewProject(string invokeid, string name, QuaneVelEnumSaveMode mode, AsyncCallback callback, object state)
        {
            return BeginNewProject(invokeid, name, mode, QuaneVelEnumErrorMode.ID_VERBOSE, callback, state);
        }

        /// <summary>
        /// The work runs synchronously before Finish builds the returned IAsyncResult.
        /// EndNewProject then gives true for success and false for a cancel or a handled error.
        /// </summary>
        public IAsyncResult BeginNewProject(string invokeid, string name, QuaneVelEnumSaveMode mode, QuaneVelEnumErrorMode errormode, AsyncCallback callback, object state)
        {
            Exception error = null;
            try
            {
                // A refused save question or a cancelled save dialog ends here as a user cancel,
                // which Finish turns into false with no message. A failed save throws its own
                // error instead. In both cases the current project stays open.
                if (!CloseCurrentProject(invokeid, mode)) throw new QuaneVelExceptionUserCancel();

                BeforeNewProjectEvent?.Invoke(this, new QuaneVelEventBeforeActionProjectArgs(invokeid, name));
                ClearProject(invokeid);
                m_Database.Reset();
                // A null name becomes "", the unnamed project. Saving it later asks for a file
                // name, because SaveProject treats an empty name as none.
                m_Project.SetName(name ?? "");
                m_Database.RaiseUpdated(invokeid, m_Project.Name);
                AddLog(QuaneVelEnumLogTyp.ID_LOG_TRACE, "New project");
            }
            catch (Exception ex)
            {
                error = ex;
            }
            // Raised on success and failure alike, with the success flag and the error. After a
            // cancel, m_Project.Name is still the old project's name, since SetName was not
            // reached.
            NewProjectEvent?.Invoke(this, new QuaneVelEventActionProjectArgs(invokeid, error == null, error, m_Project.Name));
            return Finish(error, errormode, callback, state);
        }

        public bool EndNewProject(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        #endregion

        #region Open

        public IAsyncResult BeginOpenProject(string invokeid, string name, QuaneVelEnumSaveMode mode, AsyncCallback callback, object state)
        {
            return BeginOpenProject(invokeid, name, mode, QuaneVelEnumErrorMode.ID_VERBOSE, callback, state);
        }

        public IAsyncResult BeginOpenProject(string invokeid, string name, QuaneVelEnumSaveMode mode, QuaneVelEnumErrorMode errormode, AsyncCallback callback, object state)
        {
            // Same path as a template open, but with template false, so the opened file keeps its
            // name.
            return OpenFile(invokeid, name, mode, errormode, false, callback, state);
        }

        public bool EndOpenProject(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// A template opens as a new, unnamed project.
        /// </summary>
        public IAsyncResult BeginOpenTemplate(string invokeid, string name, QuaneVelEnumSaveMode mode, AsyncCallback callback, object state)
        {
            return OpenFile(invokeid, name, mode, QuaneVelEnumErrorMode.ID_VERBOSE, true, callback, state);
        }

        public bool EndOpenTemplate(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// The file is read before the current project is closed, so a file that is missing or no
        /// project file leaves the current project as it is.
        /// </summary>
        private IAsyncResult OpenFile(string invokeid, string name, QuaneVelEnumSaveMode mode, QuaneVelEnumErrorMode errormode, bool template, AsyncCallback callback, object state)
        {
            Exception error = null;
            try
            {
                // With no name given the user picks a file; a given name skips the dialog.
                if (string.IsNullOrEmpty(name)) name = AskFileName(false, template, "");
                if (name == "") throw new QuaneVelExceptionUserCancel();

                XmlDocument doc = clsProjectFile.Load(name);
                if (!CloseCurrentProject(invokeid, mode)) throw new QuaneVelExceptionUserCancel();

                BeforeOpenProjectEvent?.Invoke(this, new QuaneVelEventBeforeActionProjectArgs(invokeid, name));
                ClearProject(invokeid);
                clsProjectFile.Read(doc, this);
                // The template's path is not kept as the project name, so a later save asks for a
                // file name.
                m_Project.SetName(template ? "" : name);
                m_Project.LoadDevices(invokeid);
                // What the device objects store while loading is no change of the project.
                m_Project.SetChanged(false);
                m_Plant.SetChanged(false);
                m_Database.RaiseUpdated(invokeid, m_Project.Name);
                AddLog(QuaneVelEnumLogTyp.ID_LOG_TRACE, "Project opened: " + name);
            }
            catch (Exception ex)
            {
                error = ex;
            }
            // The event gets the name as it stands at this point: the path chosen in the dialog,
            // or "" after a cancelled dialog.
            OpenProjectEvent?.Invoke(this, new QuaneVelEventActionProjectArgs(invokeid, error == null, error, name));
            // Load actions start only after a successful open and after the OpenProjectEvent
            // handlers have run, but before Finish completes the result.
            if (error == null) m_LoadAction.StartActions(invokeid, m_UIKernel);
            return Finish(error, errormode, callback, state);
        }

        #endregion

        #region Save

        /// <summary>
        /// Always uses ID_VERBOSE, so any save failure other than a cancel is shown in a message
        /// box.
        /// </summary>
        public IAsyncResult BeginSaveProject(string invokeid, string name, bool safecopy, AsyncCallback callback, object state)
        {
            Exception error = SaveProject(invokeid, name, safecopy);
            return Finish(error, QuaneVelEnumErrorMode.ID_VERBOSE, callback, state);
        }

        public bool EndSaveProject(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// A template is written like a project; the project keeps its name and changed state.
        /// </summary>
        public IAsyncResult BeginSaveTemplate(string invokeid, string name, AsyncCallback callback, object state)
        {
            Exception error = null;
            try
            {
                // Save dialog with the template filter, starting in the template folder taken from
                // the UI kernel's system information.
                if (string.IsNullOrEmpty(name)) name = AskFileName(true, true, "");
                if (name == "") throw new QuaneVelExceptionUserCancel();
                // The database is told about the save as for a project. No project save events or
                // RaiseAfterSave follow, and the project's name and changed flags are left
                // untouched.
                m_Database.RaiseBeforeSave();
                clsProjectFile.Save(name, this);
                AddLog(QuaneVelEnumLogTyp.ID_LOG_TRACE, "Template saved: " + name);
            }
            catch (Exception ex)
            {
                error = ex;
            }
            return Finish(error, QuaneVelEnumErrorMode.ID_VERBOSE, callback, state);
        }

        public bool EndSaveTemplate(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// A safety copy is written to the given file; the project keeps its name and changed
        /// state.
        /// </summary>
        private Exception SaveProject(string invokeid, string name, bool safecopy)
        {
            Exception error = null;
            try
            {
                // The current project name prefills the dialog; for an unnamed project ("") the
                // dialog starts empty. SaveCurrentProject relies on this to get a file name when
                // an unnamed project must be saved.
                if (string.IsNullOrEmpty(name)) name = AskFileName(true, false, m_Project.Name);
                if (name == "") throw new QuaneVelExceptionUserCancel();

                // Order: the Before event, RaiseBeforeSave, writing the file, then name and flags.
                // If writing throws, name and changed flags keep their old values, so the project
                // still counts as changed.
                BeforeSaveProjectEvent?.Invoke(this, new QuaneVelEventBeforeActionProjectSaveArgs(invokeid, name, safecopy));
                m_Database.RaiseBeforeSave();
                clsProjectFile.Save(name, this);
                if (!safecopy)
                {
                    m_Project.SetName(name);
                    m_Project.SetChanged(false);
                    m_Plant.SetChanged(false);
                }
                // Raised for safety copies too, with the name of the file actually written.
                m_Database.RaiseAfterSave(invokeid, name);
                AddLog(QuaneVelEnumLogTyp.ID_LOG_TRACE, "Project saved: " + name);
            }
            catch (Exception ex)
            {
                error = ex;
            }
            // Raised even on a cancel or a failure. A save started from CloseCurrentProject
            // therefore reports here before SaveCurrentProject rethrows its error.
            SaveProjectEvent?.Invoke(this, new QuaneVelEventActionProjectSaveArgs(invokeid, error == null, error, name, safecopy));
            // Returns the error instead of finishing, so BeginSaveProject and SaveCurrentProject
            // can each decide how to handle it.
            return error;
        }

        public IAsyncResult BeginKillSaveCopy(string invokeid, string name, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndKillSaveCopy(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        #endregion

        #region Device catalogue

        public IAsyncResult BeginScanDeviceCatalogue(string invokeid, AsyncCallback callback, object state)
        {
            // Without a token the scan cannot be cancelled.
            return BeginScanDeviceCatalogue(invokeid, CancellationToken.None, callback, state);
        }

        /// <summary>
        /// Fills the device catalogue from the device-object add-ins of the UI kernel and writes
        /// it to its file.
        /// </summary>
        public IAsyncResult BeginScanDeviceCatalogue(string invokeid, CancellationToken canceltoken, AsyncCallback callback, object state)
        {
            bool res = true;
            QuaneVelEventCancelBaseArgs validargs = new QuaneVelEventCancelBaseArgs(invokeid);
            ScanDeviceCatalogueValidEvent?.Invoke(this, validargs);
            // A handler can veto the scan. Then neither the before event nor the after event is
            // raised, and End returns false.
            if (validargs.Cancel) return clsAsyncAction.Completed(false, callback, state);

            BeforeScanDeviceCatalogueEvent?.Invoke(this, new QuaneVelEventBeforeActionBaseArgs(invokeid));
            List<IQuaneVelCatalogueNode> nodes = new List<IQuaneVelCatalogueNode>();
            // Only add-ins that are device objects contribute. The token is checked before each
            // one, so a scan already running in an add-in is stopped only by its own use of the
            // token.
            foreach (IQuaneVelAddinKernel addin in m_UIKernel.AddinCollection)
            {
                IQuaneVelDeviceObjectInt devobj = addin as IQuaneVelDeviceObjectInt;
                if (devobj == null) continue;
                if (canceltoken.IsCancellationRequested) break;
                try
                {
                    // Device objects are called one after another through their own Begin/End
                    // pair. One that throws adds no nodes but does not stop the rest. Example:
                    // with three device objects where the second throws, the catalogue is built
                    // from the first and third and the result is false.
                    nodes.AddRange(devobj.EndScanDeviceCatalogue(devobj.BeginScanDeviceCatalogue(invokeid, canceltoken, null, null)));
                }
                catch (Exception ex)
                {
                    res = false;
                    AddError(addin, ex.Message);
                }
            }

            // A cancel discards every node collected so far. The catalogue, its file and the
            // selection stay unchanged.
            if (canceltoken.IsCancellationRequested)
            {
                res = false;
            }
            else
            {
                // Replaces the whole catalogue, then relinks the project to it before the
                // selection check.
                m_Catalogue.SetNodes(nodes);
                m_Project.RelinkCatalogue();
                // A selected node whose Id is missing from the new catalogue is deselected by
                // selecting null.
                if (m_SelectedCatalogueNode != null && m_Catalogue.GetNode(m_SelectedCatalogueNode.Id) == null)
                {
                    BeginSetSelectedCatalogueNode(invokeid, null, null, null);
                }
                try
                {
                    // A failed write leaves the new catalogue in memory and only turns the result
                    // false.
                    m_Catalogue.Save(CatalogueFileName);
                }
                catch (Exception ex)
                {
                    res = false;
                    AddError(this, ex.Message);
                }
                AddLog(QuaneVelEnumLogTyp.ID_LOG_TRACE, "Device catalogue scanned: " + nodes.Count + " device types");
            }
            // The event carries no exception; failures show only in res and in the error handler.
            ScanDeviceCatalogueEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, res, null));
            return clsAsyncAction.Completed(res, callback, state);
        }

        public bool EndScanDeviceCatalogue(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        #endregion

        #region Helper

        /// <summary>
        /// Saves, drops or asks about the changes of the current project; false when the user
        /// cancels, the save's error when it fails.
        /// </summary>
        private bool CloseCurrentProject(string invokeid, QuaneVelEnumSaveMode mode)
        {
            // When neither project nor plant is changed, the project is closed without asking,
            // whatever the mode.
            if (!(m_Project.Changed || m_Plant.Changed)) return true;

            // Only the low four bits of the mode pick the case. Any value other than ID_SAVE_NO or
            // ID_SAVE_YES asks the user.
            switch ((QuaneVelEnumSaveMode)((int)mode & 0x0F))
            {
                case QuaneVelEnumSaveMode.ID_SAVE_NO:
                    return true;
                case QuaneVelEnumSaveMode.ID_SAVE_YES:
                    return SaveCurrentProject(invokeid);
                default:
                    string text = m_Project.Name == ""
                        ? "Das Projekt wurde geändert. Sollen die Änderungen gespeichert werden?"
                        : "Das Projekt \"" + m_Project.Name + "\" wurde geändert. Sollen die Änderungen gespeichert werden?";
                    // Yes saves and No drops the changes. Cancel, or any other answer including a
                    // missing message box, aborts the action.
                    switch (ShowMessage(text, QuaneVelEnumMessageTypes.ID_MSG_YESNOCANCEL | QuaneVelEnumMessageTypes.ID_MSG_QUESTION))
                    {
                        case QuaneVelEnumMessageReturn.ID_MSGRC_YES:
                            return SaveCurrentProject(invokeid);
                        case QuaneVelEnumMessageReturn.ID_MSGRC_NO:
                            return true;
                        default:
                            return false;
                    }
            }
        }

        private bool SaveCurrentProject(string invokeid)
        {
            // The current name is passed on, so an unnamed project goes through the save dialog.
            Exception error = SaveProject(invokeid, m_Project.Name, false);
            // A cancelled save dialog cancels the whole action. Any other save error is rethrown
            // into the caller's catch, so new or open fails with that error and the old project
            // stays.
            if (error is QuaneVelExceptionUserCancel) return false;
            if (error != null) throw error;
            return true;
        }

        /// <summary>
        /// Closes the current project: its devices are released and tree, plant and selections are
        /// emptied, the selections last (the device windows closing on the release select their
        /// devices as they hand on the active tab).
        /// </summary>
        private void ClearProject(string invokeid)
        {
            m_Project.Clear();
            m_Plant.Clear();
            ResetSelection(invokeid, true);
            // The emptied project is marked unchanged after the clears, so closing it again asks
            // no question.
            m_Project.SetChanged(false);
            m_Plant.SetChanged(false);
        }

        /// <summary>
        /// A user cancel is no error; any other failure goes to the error handler and, verbose,
        /// into a message box.
        /// </summary>
        private IAsyncResult Finish(Exception error, QuaneVelEnumErrorMode errormode, AsyncCallback callback, object state)
        {
            // Worked cases: no error gives true. A user cancel gives false with nothing logged.
            // Any other error is logged; then ID_VERBOSE shows a message box and gives false,
            // ID_THROW makes End throw it, and any other mode gives false.
            if (error == null) return clsAsyncAction.Completed(true, callback, state);

            if (!(error is QuaneVelExceptionUserCancel))
            {
                AddError(this, error.Message);
                if (errormode == QuaneVelEnumErrorMode.ID_VERBOSE)
                {
                    ShowMessage(error.Message, QuaneVelEnumMessageTypes.ID_MSG_OKONLY | QuaneVelEnumMessageTypes.ID_MSG_CRITICAL);
                }
                else if (errormode == QuaneVelEnumErrorMode.ID_THROW)
                {
                    return clsAsyncAction.Failed<bool>(error, callback, state);
                }
            }
            return clsAsyncAction.Completed(false, callback, state);
        }

        internal QuaneVelEnumMessageReturn ShowMessage(string text, QuaneVelEnumMessageTypes typ)
        {
            // Each message box gets a new id from clsGuid rather than the caller's invokeid.
            IAsyncResult res = m_UIKernel.BeginShowMessageBox(clsGuid.GetGuid(false), this, text, CMESSAGETITLE, typ, null, null);
            // No result from the UI kernel counts as Cancel, which CloseCurrentProject treats as
            // an abort.
            if (res == null) return QuaneVelEnumMessageReturn.ID_MSGRC_CANCEL;
            return m_UIKernel.EndShowMessageBox(res);
        }

        /// <summary>
        /// Asks for the file to open or to save; "" when the user cancels.
        /// </summary>
        private string AskFileName(bool save, bool template, string name)
        {
            FileDialog dlg;
            // The using block disposes the dialog on every path, the cancel return included.
            if (save) dlg = new SaveFileDialog(); else dlg = new OpenFileDialog();
            using (dlg)
            {
                dlg.Filter = template ? CTEMPLATEFILTER : CPROJECTFILTER;
                // The dialog appends DefaultExt when the user types a name without an extension.
                dlg.DefaultExt = template ? "TP6" : "PW6";
                if (template) dlg.InitialDirectory = m_UIKernel.SystemInformation.TemplatePath;
                // An empty name leaves FileName unset, so the dialog starts blank.
                if (name != "") dlg.FileName = name;
                if (dlg.ShowDialog() != DialogResult.OK) return "";
                return dlg.FileName;
            }
        }

        #endregion
    }
}
