/*
 * Holds one device node of the project tree. It keeps the node's place under a parent, its tag
 * name, comment, address, sort key, visibility, dates, load, online and diagnosis state, and one
 * persistent string per descriptor. The project builds it through one of two constructors and
 * fills it with SetData, SetCatalogueObject and the internal Set methods. The implemented public
 * Begin methods do their work before returning, raise their events and hand the result to
 * clsAsyncAction for the matching End call. Menus, windows and prints go to the device object,
 * which is found through the catalogue node or else by its stored id in the kernel.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using SOLRIREL.General;

namespace SOLRIREL.Project
{
    /// <summary>
    /// A node of the project tree. The kernel keeps its place in the tree, tag name, sort key and
    /// persistent data (one string per descriptor); the device behind it belongs to the
    /// device-object add-in that made its catalogue node, which the node hands menus, windows and
    /// device actions on to.
    /// </summary>
    public class clsProjectNode : IQuaneVelProjectNode, IQuaneVelControlInformation, IQuaneVelProjectNodeDiagnosis
    {
        #region Variablen

        /// <summary>
        /// The owning project. Touch uses it to flag the project as changed, and DeviceObject uses
        /// it to reach the kernel; both read it without a null check.
        /// </summary>
        private readonly clsProject m_Project;
        private readonly string m_Id;
        /// <summary>
        /// The single parent link, null for a top-level node. Only ParentNode writes it, and
        /// Parents is built from it alone.
        /// </summary>
        private clsProjectNode m_Parent = null;
        /// <summary>
        /// Children in the order the project keeps them. The project edits this list through
        /// ChildList, while Children hands out a copy.
        /// </summary>
        private readonly List<clsProjectNode> m_Children = new List<clsProjectNode>();
        /// <summary>
        /// Keyed by descriptor Id, so each descriptor holds one string and setting it again
        /// replaces the earlier one.
        /// </summary>
        private readonly Dictionary<string, string> m_PersistentData = new Dictionary<string, string>();

        /// <summary>
        /// The live catalogue node, or null when a read-back node has none yet or
        /// SetCatalogueObject(null) unlinked it. When it is present, it takes precedence over the
        /// stored names for DeviceName, Icon and DeviceObject.
        /// </summary>
        private IQuaneVelCatalogueNode m_CatalogueObject;
        /// <summary>
        /// These are copied from the catalogue node so that the node still has a device name and
        /// can still find its device object by id when no catalogue node is linked.
        /// </summary>
        private string m_CatalogueId;
        private string m_DeviceObjectId;
        private string m_DeviceName;
        /// <summary>
        /// These hold "" rather than null, because every setter maps null to "". Caption depends on
        /// this when it compares the tag name with "".
        /// </summary>
        private string m_Tagname = "";
        private string m_Comment = "";
        private string m_Address = "";
        private string m_SortKey = "";
        private bool m_Visible = true;
        private DateTime m_CreationDate;
        private DateTime m_ChangeDate;
        /// <summary>
        /// Changed only through SetLoaded, which raises LoadedEvent on a real change;
        /// ProjectNodeState is derived from it.
        /// </summary>
        private bool m_Loaded = false;
        private QuaneVelEnumNodeOnlineState m_OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_NOCONNECTION;
        /// <summary>
        /// Set only together with the time stamp through SetDiagnosis. Until then, State reads
        /// NOT_SUPPORTED and TimeStamp reads DateTime.MinValue.
        /// </summary>
        private QuaneVelEnumProjectNodeDiagnosisState m_DiagnosisState = QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED;
        private DateTime m_DiagnosisTimeStamp = DateTime.MinValue;

        #endregion

        #region Construktor

        /// <summary>
        /// A node made from a catalogue node: its device object is the one of the catalogue node.
        /// </summary>
        internal clsProjectNode(clsProject project, string id, IQuaneVelCatalogueNode cataloguenode)
            : this(project, id, cataloguenode.Id, cataloguenode.DeviceObject == null ? "" : cataloguenode.DeviceObject.Id, cataloguenode.Name, DateTime.Now)
        {
            // Set after the chained constructor has stored the catalogue node's Id, its
            // device-object Id ("" when it has none) and its name, with DateTime.Now as both
            // creation and change date. Keeping the node makes DeviceName, Icon and DeviceObject
            // follow it live.
            m_CatalogueObject = cataloguenode;
        }

        /// <summary>
        /// A node read back from a project file or the clipboard.
        /// </summary>
        internal clsProjectNode(clsProject project, string id, string catalogueid, string deviceobjectid, string devicename, DateTime creationdate)
        {
            m_Project = project;
            m_Id = id;
            // Null ids and a null name become "", so comparisons and lookups never meet null. The
            // change date starts equal to the creation date.
            m_CatalogueId = catalogueid ?? "";
            m_DeviceObjectId = deviceobjectid ?? "";
            m_DeviceName = devicename ?? "";
            m_CreationDate = creationdate;
            m_ChangeDate = creationdate;
        }

        #endregion

        #region Intern

        /// <summary>
        /// Nothing in this class writes m_Parent except this setter, so the project alone decides
        /// where the node hangs.
        /// </summary>
        internal clsProjectNode ParentNode { get { return m_Parent; } set { m_Parent = value; } }
        /// <summary>
        /// Returns the live list, not a copy. Adding or removing here changes the tree directly and
        /// does not update ParentNode of the affected child.
        /// </summary>
        internal List<clsProjectNode> ChildList { get { return m_Children; } }
        internal string CatalogueId { get { return m_CatalogueId; } }
        internal string DeviceObjectId { get { return m_DeviceObjectId; } }
        /// <summary>
        /// Lets the project read or fill the strings directly. Writes through it skip Touch, so
        /// they neither change ChangeDate nor mark the project as changed.
        /// </summary>
        internal IDictionary<string, string> PersistentDataInt { get { return m_PersistentData; } }

        /// <summary>
        /// Looks first at the catalogue node's device object, then falls back to the kernel's
        /// search by the stored id. The cast also turns a catalogue device object that lacks the
        /// internal interface into null, which triggers the fallback. Returns null when neither
        /// search finds one, for example with an empty id.
        /// </summary>
        internal IQuaneVelDeviceObjectInt DeviceObject
        {
            get
            {
                IQuaneVelDeviceObjectInt devobj = null;
                if (m_CatalogueObject != null) devobj = m_CatalogueObject.DeviceObject as IQuaneVelDeviceObjectInt;
                // Example: a node read back with device-object id "X" and no catalogue node asks
                // the kernel, which scans the UI kernel's add-ins for the Id "X".
                if (devobj == null) devobj = m_Project.Kernel.GetDeviceObject(m_DeviceObjectId);
                return devobj;
            }
        }

        /// <summary>
        /// Passing null unlinks the catalogue node but keeps the stored ids and name, so DeviceName
        /// and the lookup by id still work afterwards.
        /// </summary>
        internal void SetCatalogueObject(IQuaneVelCatalogueNode cataloguenode)
        {
            m_CatalogueObject = cataloguenode;
            if (cataloguenode == null) return;
            m_CatalogueId = cataloguenode.Id;
            m_DeviceName = cataloguenode.Name;
            // A catalogue node without a device object leaves the previously stored device-object
            // id in place rather than clearing it.
            if (cataloguenode.DeviceObject != null) m_DeviceObjectId = cataloguenode.DeviceObject.Id;
        }

        /// <summary>
        /// Sets all editable fields at once. Unlike the Begin setters, it raises no events and does
        /// not call Touch, so the project is not marked as changed.
        /// </summary>
        internal void SetData(string tagname, string comment, string address, string sortkey, bool visible, DateTime changedate)
        {
            m_Tagname = tagname ?? "";
            m_Comment = comment ?? "";
            m_Address = address ?? "";
            m_SortKey = sortkey ?? "";
            m_Visible = visible;
            m_ChangeDate = changedate;
        }

        /// <summary>
        /// Returns early on an unchanged value, so LoadedEvent fires only on a real transition;
        /// ProjectNodeState flips between STATE_UP and STATE_NOTLOADED with it.
        /// </summary>
        internal void SetLoaded(bool loaded)
        {
            if (m_Loaded == loaded) return;
            m_Loaded = loaded;
            LoadedEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }

        /// <summary>
        /// Same guard as SetLoaded: repeated calls with the current state raise no
        /// OnlineStateEvent.
        /// </summary>
        internal void SetOnlineState(QuaneVelEnumNodeOnlineState onlinestate)
        {
            if (m_OnlineState == onlinestate) return;
            m_OnlineState = onlinestate;
            OnlineStateEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }

        /// <summary>
        /// Stores state and time without a change check or an event, so the new values are only
        /// seen when State and TimeStamp are next read.
        /// </summary>
        internal void SetDiagnosis(QuaneVelEnumProjectNodeDiagnosisState diagstate, DateTime timestamp)
        {
            m_DiagnosisState = diagstate;
            m_DiagnosisTimeStamp = timestamp;
        }

        /// <summary>
        /// Shared by the public setters for tag name, sort key and persistent data. It stamps
        /// ChangeDate with the local time and marks the owning project as changed.
        /// </summary>
        private void Touch()
        {
            m_ChangeDate = DateTime.Now;
            m_Project.SetChanged(true);
        }

        #endregion

        #region IQuaneVelDescriptor

        public string Id { get { return m_Id; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWPROJECTNODE; } }

        #endregion

        #region Properties

        public string Address { get { return m_Address; } }

        /// <summary>
        /// The tag name, or the device name while the node has none.
        /// </summary>
        public string Caption { get { return m_Tagname != "" ? m_Tagname : DeviceName; } }

        public IQuaneVelCatalogueNode CatalogueObject { get { return m_CatalogueObject; } }

        public DateTime ChangeDate { get { return m_ChangeDate; } }

        public QuaneVelEnumNodeChangeState ChangeState { get { return QuaneVelEnumNodeChangeState.ID_PSTATE_UNKNOWN; } }

        public ReadOnlyCollection<IQuaneVelProjectNode> Children
        {
            // Builds a new read-only copy on each read, so callers cannot alter the tree, and a
            // copy already taken does not see later changes to the children.
            get { return new List<IQuaneVelProjectNode>(m_Children).AsReadOnly(); }
        }

        public string Comment { get { return m_Comment; } }

        public DateTime CreationDate { get { return m_CreationDate; } }

        public QuaneVelDatasetFormat DataSetFormat { get { return null; } }

        public QuaneVelEnumDeviceChangeState DeviceChangeState { get { return QuaneVelEnumDeviceChangeState.ID_DSTATE_UNKNOWN; } }

        /// <summary>
        /// Prefers the live catalogue name and uses the stored name only without a catalogue node.
        /// Example: with no tag name and a catalogue name of "Pump", Caption reads "Pump".
        /// </summary>
        public string DeviceName { get { return m_CatalogueObject != null ? m_CatalogueObject.Name : m_DeviceName; } }

        /// <summary>
        /// Without a catalogue node there is no icon, even when the device object can be found by
        /// id.
        /// </summary>
        public Icon Icon { get { return m_CatalogueObject != null ? m_CatalogueObject.Icon : null; } }

        public bool Loaded { get { return m_Loaded; } }

        public QuaneVelEnumNodeOnlineState OnlineState { get { return m_OnlineState; } }

        /// <summary>
        /// The parent node, none for a node at the top of the project.
        /// </summary>
        public ReadOnlyCollection<IQuaneVelProjectNode> Parents
        {
            // The list holds at most one entry, because a node has a single parent; it is empty at
            // the top of the project.
            get
            {
                List<IQuaneVelProjectNode> parents = new List<IQuaneVelProjectNode>();
                if (m_Parent != null) parents.Add(m_Parent);
                return parents.AsReadOnly();
            }
        }

        public QuaneVelEnumProjectNodeState ProjectNodeState
        {
            get { return m_Loaded ? QuaneVelEnumProjectNodeState.STATE_UP : QuaneVelEnumProjectNodeState.STATE_NOTLOADED; }
        }

        public string SortKey { get { return m_SortKey; } }

        public string Tagname { get { return m_Tagname; } }

        public QuaneVelEnumProjectNodeTyp NodeTyp { get { return QuaneVelEnumProjectNodeTyp.ID_DEVICE; } }

        public bool Visible { get { return m_Visible; } }

        #endregion

        #region IQuaneVelProjectNodeDiagnosis

        /// <summary>
        /// A node whose device object is loaded reads its state from the device.
        /// </summary>
        public QuaneVelEnumProjectNodeDiagnosisSource DiagnosisSource
        {
            // Evaluates DeviceObject on each read, so the answer follows the catalogue node and
            // the add-ins present at that moment.
            get { return DeviceObject != null ? QuaneVelEnumProjectNodeDiagnosisSource.DEVICE : QuaneVelEnumProjectNodeDiagnosisSource.NOT_AVAILABLE; }
        }

        public QuaneVelEnumProjectNodeDiagnosisState State { get { return m_DiagnosisState; } }

        public DateTime TimeStamp { get { return m_DiagnosisTimeStamp; } }

        #endregion

        #region Events

        public event EventHandler<QuaneVelEventActionBaseArgs> AddObjectCallbackObserverEvent;
        public event EventHandler<QuaneVelEventBaseArgs> AddressEvent;
        public event EventHandler<QuaneVelEventBaseArgs> CaptionEvent;
        public event EventHandler<QuaneVelEventBaseArgs> ChangeStateEvent;
        public event EventHandler<QuaneVelEventBaseArgs> CommentEvent;
        public event EventHandler<QuaneVelEventBaseArgs> DeviceChangeStateEvent;
        public event EventHandler<QuaneVelEventBaseArgs> DeviceNameEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> ForceLoadEvent;
        public event EventHandler<QuaneVelEventActionObjectArgs> GetObjectPointerEvent;
        public event EventHandler<QuaneVelEventActionPrintStreamArgs> GetPrintStreamEvent;
        public event EventHandler<QuaneVelEventBaseArgs> IconEvent;
        public event EventHandler<QuaneVelEventBaseArgs> LoadedEvent;
        public event EventHandler<QuaneVelEventBaseArgs> MenuChangedEvent;
        public event EventHandler<QuaneVelEventBaseArgs> OnlineStateEvent;
        public event EventHandler<QuaneVelEventBaseArgs> ProjectNodeStateEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> ReleaseObjectPointerEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> RemoveObjectCallbackObserverEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetTagnameEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetSortKeyEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetVisibleEvent;
        public event EventHandler<QuaneVelEventBaseArgs> SortKeyEvent;
        public event EventHandler<QuaneVelEventBaseArgs> TagnameEvent;
        public event EventHandler<QuaneVelEventBaseArgs> VisibleEvent;
        public event EventHandler<QuaneVelEventActionPersistentDataArgs> GetPersistentDataEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetPersistentDataEvent;

        #endregion

        #region Tag name, sort key

        /// <summary>
        /// Stores the name without comparing it with the old one and marks the change. It then
        /// raises TagnameEvent, then CaptionEvent because Caption derives from the tag name, and
        /// finally SetTagnameEvent with the invoke id. The result true is complete before this
        /// returns.
        /// </summary>
        public IAsyncResult BeginSetTagname(string invokeid, string tagname, AsyncCallback callback, object state)
        {
            m_Tagname = tagname ?? "";
            Touch();
            TagnameEvent?.Invoke(this, new QuaneVelEventBaseArgs());
            CaptionEvent?.Invoke(this, new QuaneVelEventBaseArgs());
            SetTagnameEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        /// <summary>
        /// Reads back the value that the Begin call handed to clsAsyncAction.Completed.
        /// </summary>
        public bool EndSetTagname(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        /// <summary>
        /// The sort key of a node orders its children: "Address", "Tag", or else the caption.
        /// </summary>
        public IAsyncResult BeginSetSortKey(string invokeid, string sortkey, AsyncCallback callback, object state)
        {
            // No CaptionEvent is raised here, because Caption does not depend on the sort key.
            m_SortKey = sortkey ?? "";
            Touch();
            SortKeyEvent?.Invoke(this, new QuaneVelEventBaseArgs());
            SetSortKeyEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetSortKey(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginSetVisible(string invokeid, bool visible, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndSetVisible(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        #endregion

        #region IQuaneVelNodePersistentData

        /// <summary>
        /// Answers "" for a descriptor that never stored data, so a missing entry looks the same as
        /// an empty one. Descriptor must not be null, since its Id is read directly.
        /// </summary>
        public IAsyncResult BeginGetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, AsyncCallback callback, object state)
        {
            string data;
            if (!m_PersistentData.TryGetValue(Descriptor.Id, out data)) data = "";
            GetPersistentDataEvent?.Invoke(this, new QuaneVelEventActionPersistentDataArgs(invokeid, true, null, data));
            return clsAsyncAction.Completed(data, callback, state);
        }

        public string EndGetPersistentData(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<string>(asyncResult);
        }

        /// <summary>
        /// Kept with the node and written into the project file when the project is saved.
        /// </summary>
        public IAsyncResult BeginSetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, string data, AsyncCallback callback, object state)
        {
            // Replaces any earlier string for the same descriptor id. Null is stored as "", which
            // matches what BeginGetPersistentData returns for a missing key.
            m_PersistentData[Descriptor.Id] = data ?? "";
            Touch();
            SetPersistentDataEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetPersistentData(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        #endregion

        #region Hand on to the device object

        /// <summary>
        /// The menu of the node is the menu its device object gives for it.
        /// </summary>
        public IAsyncResult BeginGetMenu(QuaneVelEnumMenuTyp type, AsyncCallback callback, object state)
        {
            // Stays null unless the device object returns a menu; the fallback below turns that
            // into an empty list, so EndGetMenu never yields null.
            ReadOnlyCollection<QuaneVelMenuItem> menu = null;
            IQuaneVelDeviceObjectInt devobj = DeviceObject;
            if (devobj != null)
            {
                // The node passes itself so the device object builds the menu for this node. The
                // call is ended at once without a callback, so the menu is ready before this
                // method returns.
                IAsyncResult res = devobj.BeginGetNodeMenu(type, this, null, null);
                if (res != null) menu = devobj.EndGetNodeMenu(res);
            }
            if (menu == null) menu = new List<QuaneVelMenuItem>().AsReadOnly();
            return clsAsyncAction.Completed(menu, callback, state);
        }

        public ReadOnlyCollection<QuaneVelMenuItem> EndGetMenu(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<ReadOnlyCollection<QuaneVelMenuItem>>(asyncResult);
        }

        /// <summary>
        /// The windows of the node are those its device object names; the control opened gets the
        /// node as its source.
        /// </summary>
        public IAsyncResult BeginGetUserInterfaceInfo(QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state)
        {
            QuaneVelUserInterfaceInformation info = null;
            // A device object that does not implement IQuaneVelControlInformation counts as none.
            // Unlike the menu, there is no fallback, so info stays null then.
            IQuaneVelControlInformation ctrlinfo = DeviceObject as IQuaneVelControlInformation;
            if (ctrlinfo != null)
            {
                IAsyncResult res = ctrlinfo.BeginGetUserInterfaceInfo(typ, typinfo, null, null);
                if (res != null) info = ctrlinfo.EndGetUserInterfaceInfo(res);
            }
            return clsAsyncAction.Completed(info, callback, state);
        }

        public QuaneVelUserInterfaceInformation EndGetUserInterfaceInfo(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<QuaneVelUserInterfaceInformation>(asyncResult);
        }

        /// <summary>
        /// The print of the node is the one its device object gives ("" without one).
        /// </summary>
        public IAsyncResult BeginGetPrintStream(string invokeid, QuaneVelEnumUserinterfaceType type, string typinfo, AsyncCallback callback, object state)
        {
            // Starts as "", so a node without a device object yields an empty print. The device
            // object's Begin and End are chained in one expression, so the stream is complete
            // before GetPrintStreamEvent is raised.
            string stream = "";
            IQuaneVelDeviceObjectInt devobj = DeviceObject;
            if (devobj != null) stream = devobj.EndGetPrintStream(devobj.BeginGetPrintStream(invokeid, this, type, typinfo, null, null));
            GetPrintStreamEvent?.Invoke(this, new QuaneVelEventActionPrintStreamArgs(invokeid, true, null, stream));
            return clsAsyncAction.Completed(stream, callback, state);
        }

        public string EndGetPrintStream(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<string>(asyncResult);
        }

        #endregion

        #region Not used by the frame

        public IAsyncResult BeginAddObjectCallbackObserver(string invokeid, object observer, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndAddObjectCallbackObserver(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public IAsyncResult BeginForceLoad(string invokeid, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndForceLoad(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public IAsyncResult BeginGetObjectPointer(string invokeid, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public object EndGetObjectPointer(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }


        public IAsyncResult BeginReleaseObjectPointer(string invokeid, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndReleaseObjectPointer(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public IAsyncResult BeginRemoveObjectCallbackObserver(string invokeid, object observer, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndRemoveObjectCallbackObserver(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public IAsyncResult BeginSetChildAddress(string childsystemtag, object addressinfo, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndSetChildAddress(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
