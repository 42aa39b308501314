using System;
using JALREFEN.Classes;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// each interface has its private node get/set for that interface
    /// the set get synchronised with the interfaces node getter/setter
    /// </summary>
    public interface IQuaneVelKernel: JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        /// <summary>
        /// Entry point to all host services.
        /// </summary>
        IQuaneVelAction Action { get; }

        IQuaneVelCatalogue Catalogue { get; }

        IQuaneVelClipboard Clipboard { get; }

        /// <summary>
        /// IQuaneVelDatabase (.Database) is OBSOLETE. use IQuaneVelProject (.Project) instead
        /// </summary>
        [Obsolete("use IQuaneVelProject instead", false)]
        IQuaneVelDatabase Database { get; }

        IQuaneVelDiagnosis Diagnosis { get; }

        IQuaneVelErrorHandler ErrorHandler { get; }

        IQuaneVelLoadAction LoadAction { get; }

        IQuaneVelProject Project { get; }

        IQuaneVelLog Log { get; }

        /// <summary>
        /// registers a type to be handled as descriptor
        /// without registering beginget will fail
        /// 
        /// used to identify or op objects from interface methods
        /// </summary>
        System.IAsyncResult BeginRegisterType(Type type, AsyncCallback callback, object state);

        bool EndRegisterType(System.IAsyncResult asyncResult);

        /// <summary>
        /// The selected nodes can change only through the matching BeginSetSelected calls, which
        /// raise their events.
        /// </summary>
        JALREFEN.Interfaces.IQuaneVelCatalogueNode SelectedCatalogueNode { get; }
        JALREFEN.Interfaces.IQuaneVelClipboardNode SelectedClipboardNode { get; }
        JALREFEN.Interfaces.IQuaneVelPlantNode SelectedPlantNode { get; }
        JALREFEN.Interfaces.IQuaneVelProjectNode SelectedProjectNode { get; }

        System.IAsyncResult BeginSetSelectedCatalogueNode(string invokeid, JALREFEN.Interfaces.IQuaneVelCatalogueNode node, AsyncCallback callback, object state);

        bool EndSetSelectedCatalogueNode(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionCatalogueNodeArgs> SetSelectedCatalogueNodeEvent;

        /// <summary>
        /// The catalogue node selected in the update manager's list; the device catalogue window
        /// falls back to it when no catalogue node is selected.
        /// </summary>
        JALREFEN.Interfaces.IQuaneVelCatalogueNode SelectedUpdateManagerCatalogueNode { get; }

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionCatalogueNodeArgs> SetSelectedUpdateManagerCatalogueNodeEvent;

        System.IAsyncResult BeginSetSelectedClipboardNode(string invokeid, JALREFEN.Interfaces.IQuaneVelClipboardNode node, AsyncCallback callback, object state);

        bool EndSetSelectedClipboardNode(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionClipboardNodeArgs> SetSelectedClipboardNodeEvent;

        System.IAsyncResult BeginSetSelectedPlantNode(string invokeid, JALREFEN.Interfaces.IQuaneVelPlantNode node, AsyncCallback callback, object state);

        bool EndSetSelectedPlantNode(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionPlantNodeArgs> SetSelectedPlantNodeEvent;

        System.IAsyncResult BeginSetSelectedProjectNode(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, AsyncCallback callback, object state);

        bool EndSetSelectedProjectNode(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> SetSelectedProjectNodeEvent;

        IQuaneVelUpdateManager UpdateManager { get; }

        String UserName { get; }

        JALREFEN.Enumerations.QuaneVelEnumUserRole UserRole { get; }

        JALREFEN.Interfaces.IQuaneVelPlant Plant { get; }

        /// <summary>
        /// Transaction events bracket a group of changes so listeners can defer refreshing until
        /// the end.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBeforeActionBaseArgs> TransactionStartEvent;

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> TransactionEndEvent;

        JALREFEN.Interfaces.IQuaneVelUIKernel UserInterface { get; }
    }
}
