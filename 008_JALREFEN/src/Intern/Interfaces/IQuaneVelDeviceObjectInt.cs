using System;
using System.Collections.ObjectModel;
using System.Threading;

namespace JALREFEN.Intern.Interfaces
{
    /// <summary>
    /// Implemented by a device-object add-in (an IQuaneVelAddinKernel whose ObjectTyp is ID_PWDO).
    /// The kernel fills its device catalogue from it, and hands on to it every project node made
    /// from one of its catalogue nodes: the device behind the node is the add-in's, the node (its
    /// place in the tree, tag name and persistent data) is the kernel's. The add-in keeps the
    /// data of its devices in the node's persistent data under its own descriptor, which the
    /// kernel writes into the project file and gives back when the project is opened or the node
    /// is pasted.
    /// </summary>
    public interface IQuaneVelDeviceObjectInt
    {
        /// <summary>
        /// Scans the device types the add-in offers. The kernel keeps a copy of each node in its
        /// device catalogue; DeviceObject of each node must be the add-in.
        /// </summary>
        IAsyncResult BeginScanDeviceCatalogue(string invokeid, CancellationToken canceltoken, AsyncCallback callback, object state);

        ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelCatalogueNode> EndScanDeviceCatalogue(IAsyncResult asyncResult);

        /// <summary>
        /// Creates the device of a node new in the project, or loads it from the node's persistent
        /// data when the node comes from a project file or the clipboard. CatalogueObject of the
        /// node is null when its catalogue node is no longer in the catalogue.
        /// </summary>
        IAsyncResult BeginLoadProjectNode(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, AsyncCallback callback, object state);

        bool EndLoadProjectNode(IAsyncResult asyncResult);

        /// <summary>
        /// Releases the device of a node when the project is closed, or deletes it when remove is
        /// true (the node is removed from the project).
        /// </summary>
        IAsyncResult BeginUnloadProjectNode(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, bool remove, AsyncCallback callback, object state);

        bool EndUnloadProjectNode(IAsyncResult asyncResult);

        IAsyncResult BeginConnectNode(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state);

        bool EndConnectNode(IAsyncResult asyncResult);

        IAsyncResult BeginDisconnectNode(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state);

        bool EndDisconnectNode(IAsyncResult asyncResult);

        /// <summary>
        /// Reads the data of the device into the node's device data.
        /// </summary>
        IAsyncResult BeginUploadNode(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state);

        bool EndUploadNode(IAsyncResult asyncResult);

        /// <summary>
        /// Writes the node's device data into the device.
        /// </summary>
        IAsyncResult BeginDownloadNode(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state);

        bool EndDownloadNode(IAsyncResult asyncResult);

        /// <summary>
        /// Reads the diagnosis state of the device.
        /// </summary>
        IAsyncResult BeginGetDiagnosis(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, AsyncCallback callback, object state);

        JALREFEN.Enumerations.QuaneVelEnumProjectNodeDiagnosisState EndGetDiagnosis(IAsyncResult asyncResult);

        /// <summary>
        /// The menu entries of the node's device (the add-in's own entries come from its
        /// IQuaneVelAddinKernel.BeginGetMenu).
        /// </summary>
        IAsyncResult BeginGetNodeMenu(JALREFEN.Enumerations.QuaneVelEnumMenuTyp typ, JALREFEN.Interfaces.IQuaneVelProjectNode node, AsyncCallback callback, object state);

        ReadOnlyCollection<JALREFEN.Classes.QuaneVelMenuItem> EndGetNodeMenu(IAsyncResult asyncResult);

        /// <summary>
        /// The print of the node's device.
        /// </summary>
        IAsyncResult BeginGetPrintStream(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state);

        string EndGetPrintStream(IAsyncResult asyncResult);
    }
}
