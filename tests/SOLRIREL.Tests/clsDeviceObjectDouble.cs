/*
 * Plays the part of a device-object add-in. The kernel finds it in the UI kernel double's add-in
 * list, asks it for its device types and hands project nodes to it to load, unload, connect,
 * upload and so on. Each supported call completes at once through Done, adds a line to Calls and
 * returns a fixed or settable result, so tests can check which calls the kernel made and in what
 * order. Device data lives in each node's persistent data under this object's own descriptor,
 * which makes it part of the project file. The catalogue nodes it returns point back to it through
 * DeviceObject.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;
using System.Threading;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using PWUtil5;

namespace SOLRIREL.Tests
{
    /// <summary>
    /// Test double of a device-object add-in as the frame loads it (PWDO_FDT is not yet there):
    /// it offers two device types and keeps its devices in the nodes' persistent data.
    /// </summary>
    internal class clsDeviceObjectDouble : IQuaneVelAddinKernel, IQuaneVelDeviceObjectInt
    {
        /// <summary>
        /// The Id of this device object. Because the object passes itself as the descriptor when it
        /// reads and writes node data, this id also identifies where the device data is kept.
        /// </summary>
        internal const string CID = "{DEVICEOBJECTDOUBLE}";
        /// <summary>
        /// A log of calls as text, such as "Scan", "Load &lt;node id&gt; new" or "Delete &lt;node
        /// id&gt;", in the order the kernel made them.
        /// </summary>
        internal readonly List<string> Calls = new List<string>();
        /// <summary>
        /// The result every connect returns; a test can set it to false to make connecting fail.
        /// </summary>
        internal bool ConnectResult = true;

        /// <summary>
        /// Builds an async result that is already complete and marked as completed synchronously.
        /// Callback and state are always null here, so the callback a caller passes to a Begin
        /// method is not kept.
        /// </summary>
        private static IAsyncResult Done<T>(T result)
        {
            AsyncResult<T> ar = new AsyncResult<T>(null, null);
            ar.SetAsCompleted(result, true);
            return ar;
        }

        /// <summary>
        /// Casts back to the result type that Done created; an IAsyncResult of any other type makes
        /// the cast throw InvalidCastException.
        /// </summary>
        private static T End<T>(IAsyncResult ar) { return ((AsyncResult<T>)ar).EndInvoke(); }

        public string Id { get { return CID; } }
        public string Version { get { return "1.0"; } }
        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWDO; } }

        public IAsyncResult BeginScanDeviceCatalogue(string invokeid, CancellationToken canceltoken, AsyncCallback callback, object state)
        {
            // The cancellation token is not checked; every scan returns the same two nodes.
            Calls.Add("Scan");
            // The modem requires no protocol and supports HART; the flowmeter requires HART and
            // supports none.
            List<IQuaneVelCatalogueNode> nodes = new List<IQuaneVelCatalogueNode>
            {
                new clsCatalogueNodeDouble(this, "{MODEM}", "HART Modem", new QuaneVelProtocol[0], new[] { new QuaneVelProtocol("HART", "HART") }),
                new clsCatalogueNodeDouble(this, "{FLOWMETER}", "Flowmeter", new[] { new QuaneVelProtocol("HART", "HART") }, new QuaneVelProtocol[0]),
            };
            return Done(nodes.AsReadOnly());
        }

        public ReadOnlyCollection<IQuaneVelCatalogueNode> EndScanDeviceCatalogue(IAsyncResult asyncResult) { return End<ReadOnlyCollection<IQuaneVelCatalogueNode>>(asyncResult); }

        /// <summary>
        /// A new node gets a device made from its catalogue node; a node with data keeps it.
        /// </summary>
        public IAsyncResult BeginLoadProjectNode(string invokeid, IQuaneVelProjectNode node, AsyncCallback callback, object state)
        {
            // Reads the data stored under this device object; an empty string means the node has
            // no device yet.
            string data = node.EndGetPersistentData(node.BeginGetPersistentData(invokeid, this, null, null));
            // Example: a new HART Modem node reads "" and gets "device HART Modem". After a save
            // and reopen, the same node reads that text and is left as it is.
            if (data == "") node.EndSetPersistentData(node.BeginSetPersistentData(invokeid, this, "device " + node.DeviceName, null, null));
            // Logs "Load <id> new" on a first load and "Load <id> device HART Modem" when data was
            // present, so tests can tell fresh nodes from reopened ones.
            Calls.Add("Load " + node.Id + (data == "" ? " new" : " " + data));
            return Done(true);
        }

        public bool EndLoadProjectNode(IAsyncResult asyncResult) { return End<bool>(asyncResult); }

        public IAsyncResult BeginUnloadProjectNode(string invokeid, IQuaneVelProjectNode node, bool remove, AsyncCallback callback, object state)
        {
            // A remove value of true logs Delete and false logs Unload; both report success.
            Calls.Add((remove ? "Delete " : "Unload ") + node.Id);
            return Done(true);
        }

        public bool EndUnloadProjectNode(IAsyncResult asyncResult) { return End<bool>(asyncResult); }

        public IAsyncResult BeginConnectNode(string invokeid, IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state)
        {
            Calls.Add("Connect " + node.Id);
            // Succeeds or fails according to ConnectResult at the moment of the call.
            return Done(ConnectResult);
        }

        public bool EndConnectNode(IAsyncResult asyncResult) { return End<bool>(asyncResult); }

        public IAsyncResult BeginDisconnectNode(string invokeid, IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state)
        {
            Calls.Add("Disconnect " + node.Id);
            return Done(true);
        }

        public bool EndDisconnectNode(IAsyncResult asyncResult) { return End<bool>(asyncResult); }

        public IAsyncResult BeginUploadNode(string invokeid, IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state)
        {
            Calls.Add("Upload " + node.Id);
            return Done(true);
        }

        public bool EndUploadNode(IAsyncResult asyncResult) { return End<bool>(asyncResult); }

        public IAsyncResult BeginDownloadNode(string invokeid, IQuaneVelProjectNode node, bool verbose, AsyncCallback callback, object state)
        {
            Calls.Add("Download " + node.Id);
            return Done(true);
        }

        public bool EndDownloadNode(IAsyncResult asyncResult) { return End<bool>(asyncResult); }

        public IAsyncResult BeginGetDiagnosis(string invokeid, IQuaneVelProjectNode node, AsyncCallback callback, object state)
        {
            // The diagnosis is fixed at MAINTENANCE_REQUIRED for every node.
            return Done(QuaneVelEnumProjectNodeDiagnosisState.MAINTENANCE_REQUIRED);
        }

        public QuaneVelEnumProjectNodeDiagnosisState EndGetDiagnosis(IAsyncResult asyncResult) { return End<QuaneVelEnumProjectNodeDiagnosisState>(asyncResult); }
        /// <summary>
        /// Menus and print streams are not provided; any call to them throws
        /// NotImplementedException.
        /// </summary>
        public IAsyncResult BeginGetNodeMenu(QuaneVelEnumMenuTyp typ, IQuaneVelProjectNode node, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public ReadOnlyCollection<QuaneVelMenuItem> EndGetNodeMenu(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginGetPrintStream(string invokeid, IQuaneVelProjectNode node, QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public string EndGetPrintStream(IAsyncResult asyncResult) { throw new NotImplementedException(); }

        // IQuaneVelAddinKernel: the frame's side of the add-in, not used by the kernel.
        public QuaneVelEnumAddinTyp AddinTyp { get { return QuaneVelEnumAddinTyp.ID_ADDIN_GENERAL; } }
        public int Language { get { return 0; } }
        public event EventHandler<QuaneVelEventMenuChangedArgs> MenuChangedEvent;
        public IAsyncResult BeginGetMenu(QuaneVelEnumMenuTyp typ, IQuaneVelProjectNode node, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public ReadOnlyCollection<QuaneVelMenuItem> EndGetMenu(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        /// <summary>
        /// Each of these throws NotImplementedException if called.
        /// </summary>
        public IAsyncResult BeginInitialise(IQuaneVelUIKernel kernel, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndInitialise(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginSetLanguage(int languageid, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndSetLanguage(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginStartApplication(QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public string EndStartApplication(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginTerminateApplication(string refid, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndTerminateApplication(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginUnload(AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndUnload(IAsyncResult asyncResult) { throw new NotImplementedException(); }
    }

    /// <summary>
    /// A device type of the device-object double.
    /// </summary>
    internal class clsCatalogueNodeDouble : IQuaneVelCatalogueNode
    {
        /// <summary>
        /// The device object that listed this node, returned as DeviceObject.
        /// </summary>
        private readonly IQuaneVelDescriptor m_DeviceObject;
        /// <summary>
        /// The protocol arrays are kept as passed, not copied; the read-only properties below wrap
        /// them on each get.
        /// </summary>
        private readonly QuaneVelProtocol[] m_Required;
        private readonly QuaneVelProtocol[] m_Supported;

        internal clsCatalogueNodeDouble(IQuaneVelDescriptor deviceobject, string id, string name, QuaneVelProtocol[] required, QuaneVelProtocol[] supported)
        {
            m_DeviceObject = deviceobject;
            Id = id;
            Name = name;
            m_Required = required;
            m_Supported = supported;
        }

        public string Id { get; private set; }
        public string Name { get; private set; }
        public string Version { get { return "1.2"; } }
        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWCATALOGUENODE; } }
        /// <summary>
        /// Always false: every value of this node is fixed, and the class raises none of its
        /// events.
        /// </summary>
        public bool Changed { get { return false; } }
        /// <summary>
        /// The name plus " device", for example "Flowmeter device".
        /// </summary>
        public string Description { get { return Name + " device"; } }
        public Bitmap DeviceBitmap { get { return null; } }
        public IQuaneVelDescriptor DeviceObject { get { return m_DeviceObject; } }
        /// <summary>
        /// Derived from the id: the modem node gives "{MODEM}-type", and DTMId below gives
        /// "{MODEM}-dtm".
        /// </summary>
        public string DeviceTypeId { get { return Id + "-type"; } }
        public string FDTDeviceType { get { return "FDT"; } }
        public string DeviceTypeVersion { get { return "2"; } }
        public string DeviceTypeVersionDate { get { return "2020-01-01"; } }
        public string DTMVersion { get { return "3"; } }
        public string DTMVersionDate { get { return "2021-01-01"; } }
        public string DTMId { get { return Id + "-dtm"; } }
        public string Group { get { return "Flow"; } }
        public Icon Icon { get { return null; } }
        public bool PrivateNode { get { return false; } }
        public string ProgId { get { return "Vendor.Dtm"; } }
        public string DtmRootPath { get { return ""; } }
        /// <summary>
        /// Array.AsReadOnly wraps the array without copying it, so the modem returns an empty list
        /// here and the flowmeter a list holding HART.
        /// </summary>
        public ReadOnlyCollection<QuaneVelProtocol> RequiredProtocols { get { return Array.AsReadOnly(m_Required); } }
        public string SpecVersion { get { return "1.2.1"; } }
        public ReadOnlyCollection<QuaneVelProtocol> SupportedProtocols { get { return Array.AsReadOnly(m_Supported); } }
        /// <summary>
        /// Every use case is supported except ID_IS_GENERIC.
        /// </summary>
        public bool UseCaseSupported(QuaneVelEnumDeviceUseCase usecase) { return usecase != QuaneVelEnumDeviceUseCase.ID_IS_GENERIC; }
        public string Vendor { get { return "Sample Instruments"; } }
        public bool Visible { get { return true; } }

        public event EventHandler<QuaneVelEventBaseArgs> ChangedEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetVisibleEvent;
        public event EventHandler<QuaneVelEventBaseArgs> VisibleEvent;
        public event EventHandler<QuaneVelEventActionPersistentDataArgs> GetPersistentDataEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetPersistentDataEvent;
        /// <summary>
        /// Visibility and persistent data of a catalogue node are not provided; these members throw
        /// NotImplementedException.
        /// </summary>
        public IAsyncResult BeginSetVisible(string invokeid, bool visible, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndSetVisible(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginGetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public string EndGetPersistentData(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginSetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, string data, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndSetPersistentData(IAsyncResult asyncResult) { throw new NotImplementedException(); }
    }
}
