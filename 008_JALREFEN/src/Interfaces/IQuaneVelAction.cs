/*
 * Declares the project-level operations (create, open, save, template handling, device catalogue
 * scanning and removal of a save copy) as Begin/End pairs in the .NET asynchronous programming
 * model. Each Begin method starts an operation and returns an IAsyncResult. The caller passes that
 * same object to the matching End method to get the bool outcome. Events are declared next to each
 * group; those named Before take different argument types from the plain ones, and the scan also
 * has a validity event with cancellable arguments.
 */
using System;
using System.Threading;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelAction
    {
        System.IAsyncResult BeginNewProject(string invokeid, string name, JALREFEN.Enumerations.QuaneVelEnumSaveMode mode, System.AsyncCallback callback, object state);
        /// <summary>
        /// This overload adds an error mode; the other BeginNewProject overload has none.
        /// </summary>
        System.IAsyncResult BeginNewProject(string invokeid, string name, JALREFEN.Enumerations.QuaneVelEnumSaveMode mode, JALREFEN.Enumerations.QuaneVelEnumErrorMode errormode, System.AsyncCallback callback, object state);
        /// <summary>
        /// Serves both BeginNewProject overloads, so pass the IAsyncResult from whichever one
        /// started the call.
        /// </summary>
        bool EndNewProject(System.IAsyncResult asyncResult);
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBeforeActionProjectArgs> BeforeNewProjectEvent;
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs> NewProjectEvent;
        System.IAsyncResult BeginOpenProject(string invokeid, string name, JALREFEN.Enumerations.QuaneVelEnumSaveMode mode, System.AsyncCallback callback, object state);
        System.IAsyncResult BeginOpenProject(string invokeid, string name, JALREFEN.Enumerations.QuaneVelEnumSaveMode mode, JALREFEN.Enumerations.QuaneVelEnumErrorMode errormode, System.AsyncCallback callback, object state);
        bool EndOpenProject(System.IAsyncResult asyncResult);
        /// <summary>
        /// Opening a template has only the overload without an error mode, unlike creating or
        /// opening a project.
        /// </summary>
        System.IAsyncResult BeginOpenTemplate(string invokeid, string name, JALREFEN.Enumerations.QuaneVelEnumSaveMode mode, System.AsyncCallback callback, object state);
        bool EndOpenTemplate(System.IAsyncResult asyncResult);
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBeforeActionProjectArgs> BeforeOpenProjectEvent;
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs> OpenProjectEvent;
        /// <summary>
        /// Saving takes a safecopy flag but no save mode, unlike the new and open calls.
        /// </summary>
        System.IAsyncResult BeginSaveProject(string invokeid, string name, bool safecopy, System.AsyncCallback callback, object state);
        bool EndSaveProject(System.IAsyncResult asyncResult);
        System.IAsyncResult BeginSaveTemplate(string invokeid, string name, System.AsyncCallback callback, object state);
        bool EndSaveTemplate(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBeforeActionProjectSaveArgs> BeforeSaveProjectEvent;
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectSaveArgs> SaveProjectEvent;
        System.IAsyncResult BeginScanDeviceCatalogue(string invokeid, System.AsyncCallback callback, object state);
        /// <summary>
        /// This overload takes a CancellationToken so the caller can request cancellation; the
        /// other overload takes no token.
        /// </summary>
        System.IAsyncResult BeginScanDeviceCatalogue(string invokeid, CancellationToken canceltoken, System.AsyncCallback callback, object state);
        bool EndScanDeviceCatalogue(System.IAsyncResult asyncResult);

        /// <summary>
        /// Declared with cancellable base arguments, unlike the two scan events that follow it.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs> ScanDeviceCatalogueValidEvent;
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBeforeActionBaseArgs> BeforeScanDeviceCatalogueEvent;
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> ScanDeviceCatalogueEvent;

        System.IAsyncResult BeginKillSaveCopy(string invokeid, string name, System.AsyncCallback callback, object state);

        bool EndKillSaveCopy(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs> KillSaveCopyEvent;
    }
}
