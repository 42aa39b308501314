/*
 * Holds one device type of the catalogue: text fields in a dictionary keyed by Id and the CFIELDS
 * names, two protocol lists, a use-case letter string, and private, visible and changed flags.
 * CopyFrom fills it from a scanned node, and clsCatalogue writes and reads the dictionary, lists
 * and flags directly through the internal members. The icon, bitmap and device-object reference
 * come only from a scan; a missing device object is looked up again by its saved id through the
 * kernel. Text properties read through Get, so they answer an empty string rather than null.
 * BeginSetVisible is the only public change, and it raises the visible and changed events.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using SOLRIREL.General;

namespace SOLRIREL.Catalogue
{
    /// <summary>
    /// A device type of the kernel's device catalogue: the kernel's copy of a catalogue node a
    /// device-object add-in delivered in a scan, kept in the catalogue file so that the catalogue
    /// stands before the next scan. Its icons live only as long as the scan's.
    /// </summary>
    public class clsCatalogueNode : IQuaneVelCatalogueNode
    {
        /// <summary>
        /// The letters of the use cases in the catalogue file, in the order of
        /// QuaneVelEnumDeviceUseCase.
        /// </summary>
        internal const string CUSECASES = "ducDvfesg";

        #region Variablen

        private readonly clsCatalogue m_Catalogue;
        /// <summary>
        /// Holds Id, which the constructor sets, and the CFIELDS entries; CopyFrom may store null
        /// values, which Get and Save treat as absent.
        /// </summary>
        private readonly Dictionary<string, string> m_Data = new Dictionary<string, string>();
        private readonly List<QuaneVelProtocol> m_RequiredProtocols = new List<QuaneVelProtocol>();
        private readonly List<QuaneVelProtocol> m_SupportedProtocols = new List<QuaneVelProtocol>();
        private string m_UseCases = "";
        private bool m_PrivateNode = false;
        private bool m_Visible = true;
        /// <summary>
        /// Set by a change of the visible state and cleared by clsCatalogue.Save through
        /// ChangedInt; this makes ChangedEvent fire once for each period of unsaved changes.
        /// </summary>
        private bool m_Changed = false;
        private Icon m_Icon = null;
        private Bitmap m_DeviceBitmap = null;
        /// <summary>
        /// Null after Load; the DeviceObject getter fills it from the kernel using the stored id.
        /// </summary>
        private IQuaneVelDescriptor m_DeviceObject = null;

        #endregion

        internal clsCatalogueNode(clsCatalogue catalogue, string id)
        {
            m_Catalogue = catalogue;
            // Id is stored only here, and CopyFrom does not overwrite it, so a node keeps the id
            // it was created or loaded with.
            m_Data["Id"] = id;
        }

        #region Intern

        /// <summary>
        /// The text fields by their property names, as written to the catalogue file.
        /// </summary>
        internal static readonly string[] CFIELDS = { "Version", "Name", "Description", "Vendor", "Group", "DeviceTypeId", "FDTDeviceType",
                                                       "DeviceTypeVersion", "DeviceTypeVersionDate", "DTMVersion", "DTMVersionDate", "DTMId",
                                                       "ProgId", "DtmRootPath", "SpecVersion", "DeviceObject" };

        /// <summary>
        /// Exposed for clsCatalogue's Save and Load, which read and write the fields by their
        /// CFIELDS names.
        /// </summary>
        internal IDictionary<string, string> Data { get { return m_Data; } }
        internal List<QuaneVelProtocol> RequiredProtocolList { get { return m_RequiredProtocols; } }
        internal List<QuaneVelProtocol> SupportedProtocolList { get { return m_SupportedProtocols; } }
        internal string UseCases { get { return m_UseCases; } set { m_UseCases = value ?? ""; } }
        /// <summary>
        /// These setters change the flags without raising any event; clsCatalogue uses them when
        /// loading and after saving.
        /// </summary>
        internal bool PrivateNodeInt { set { m_PrivateNode = value; } }
        internal bool VisibleInt { set { m_Visible = value; } }
        internal bool ChangedInt { set { m_Changed = value; } }

        /// <summary>
        /// Takes over the data of a node delivered by a device object's scan.
        /// </summary>
        internal void CopyFrom(IQuaneVelCatalogueNode src)
        {
            m_Data["Version"] = src.Version;
            m_Data["Name"] = src.Name;
            m_Data["Description"] = src.Description;
            m_Data["Vendor"] = src.Vendor;
            m_Data["Group"] = src.Group;
            m_Data["DeviceTypeId"] = src.DeviceTypeId;
            m_Data["FDTDeviceType"] = src.FDTDeviceType;
            m_Data["DeviceTypeVersion"] = src.DeviceTypeVersion;
            m_Data["DeviceTypeVersionDate"] = src.DeviceTypeVersionDate;
            m_Data["DTMVersion"] = src.DTMVersion;
            m_Data["DTMVersionDate"] = src.DTMVersionDate;
            m_Data["DTMId"] = src.DTMId;
            m_Data["ProgId"] = src.ProgId;
            m_Data["DtmRootPath"] = src.DtmRootPath;
            m_Data["SpecVersion"] = src.SpecVersion;
            // Only the add-in's id is kept as text, so that it can be saved; the object itself
            // goes to m_DeviceObject further down.
            m_Data["DeviceObject"] = src.DeviceObject == null ? "" : src.DeviceObject.Id;
            // The lists are cleared before copying, so a rescan replaces the protocols instead of
            // adding to them; a null list from the source leaves them empty.
            m_RequiredProtocols.Clear();
            if (src.RequiredProtocols != null) m_RequiredProtocols.AddRange(src.RequiredProtocols);
            m_SupportedProtocols.Clear();
            if (src.SupportedProtocols != null) m_SupportedProtocols.AddRange(src.SupportedProtocols);
            // Asks the source about each enum value in order and keeps the letter at that value's
            // index in CUSECASES. For example, if the source supports values 0 and 3, the string
            // becomes CUSECASES[0] followed by CUSECASES[3]. Visible and Changed are not touched,
            // so a rescan keeps the user's visible choice.
            m_UseCases = new string(Enum.GetValues(typeof(QuaneVelEnumDeviceUseCase)).Cast<QuaneVelEnumDeviceUseCase>()
                                        .Where(src.UseCaseSupported).Select(u => CUSECASES[(int)u]).ToArray());
            m_PrivateNode = src.PrivateNode;
            m_Icon = src.Icon;
            m_DeviceBitmap = src.DeviceBitmap;
            m_DeviceObject = src.DeviceObject;
        }

        private string Get(string field)
        {
            string value;
            // Missing entries and null entries both give an empty string.
            return m_Data.TryGetValue(field, out value) && value != null ? value : "";
        }

        #endregion

        #region IQuaneVelDescriptor

        public string Id { get { return Get("Id"); } }

        public string Version { get { return Get("Version"); } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWCATALOGUENODE; } }

        #endregion

        #region IQuaneVelCatalogueNode

        public bool Changed { get { return m_Changed; } }

        public string Description { get { return Get("Description"); } }

        public Bitmap DeviceBitmap { get { return m_DeviceBitmap; } }

        /// <summary>
        /// The device-object add-in that delivered the node; after a restart found again among the
        /// add-ins by its id.
        /// </summary>
        public IQuaneVelDescriptor DeviceObject
        {
            get
            {
                // If GetAddin returns null, the field stays null and the lookup is tried again on
                // the next read.
                if (m_DeviceObject == null) m_DeviceObject = m_Catalogue.Kernel.GetAddin(Get("DeviceObject"));
                return m_DeviceObject;
            }
        }

        public string DeviceTypeId { get { return Get("DeviceTypeId"); } }

        public string FDTDeviceType { get { return Get("FDTDeviceType"); } }

        public string DeviceTypeVersion { get { return Get("DeviceTypeVersion"); } }

        public string DeviceTypeVersionDate { get { return Get("DeviceTypeVersionDate"); } }

        public string DTMVersion { get { return Get("DTMVersion"); } }

        public string DTMVersionDate { get { return Get("DTMVersionDate"); } }

        public string DTMId { get { return Get("DTMId"); } }

        public string Group { get { return Get("Group"); } }

        public Icon Icon { get { return m_Icon; } }

        public string Name { get { return Get("Name"); } }

        public bool PrivateNode { get { return m_PrivateNode; } }

        public string ProgId { get { return Get("ProgId"); } }

        public string DtmRootPath { get { return Get("DtmRootPath"); } }

        public ReadOnlyCollection<QuaneVelProtocol> RequiredProtocols { get { return m_RequiredProtocols.AsReadOnly(); } }

        public string SpecVersion { get { return Get("SpecVersion"); } }

        public ReadOnlyCollection<QuaneVelProtocol> SupportedProtocols { get { return m_SupportedProtocols.AsReadOnly(); } }

        public bool UseCaseSupported(QuaneVelEnumDeviceUseCase usecase)
        {
            int idx = (int)usecase;
            // Values outside the string's range count as unsupported; inside it, a use case is
            // supported when its letter occurs in m_UseCases, as built by CopyFrom or read from
            // the file.
            return idx >= 0 && idx < CUSECASES.Length && m_UseCases.IndexOf(CUSECASES[idx]) >= 0;
        }

        public string Vendor { get { return Get("Vendor"); } }

        public bool Visible { get { return m_Visible; } }

        public event EventHandler<QuaneVelEventBaseArgs> ChangedEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetVisibleEvent;
        public event EventHandler<QuaneVelEventBaseArgs> VisibleEvent;

        /// <summary>
        /// Hides or shows the device type in the catalogue; kept by BeginSaveDeviceCatalogue.
        /// </summary>
        public IAsyncResult BeginSetVisible(string invokeid, bool visible, AsyncCallback callback, object state)
        {
            // Setting the value the node already has raises neither VisibleEvent nor ChangedEvent.
            if (m_Visible != visible)
            {
                m_Visible = visible;
                VisibleEvent?.Invoke(this, new QuaneVelEventBaseArgs());
                // ChangedEvent fires only on the first change after creation, load or the last
                // save, because Save resets the flag.
                if (!m_Changed)
                {
                    m_Changed = true;
                    ChangedEvent?.Invoke(this, new QuaneVelEventBaseArgs());
                }
            }
            // SetVisibleEvent reports success on every call, whether anything changed or not. The
            // result is built as complete with true before returning, and EndSetVisible hands that
            // value back.
            SetVisibleEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetVisible(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        #endregion

        #region IQuaneVelNodePersistentData

        public event EventHandler<QuaneVelEventActionPersistentDataArgs> GetPersistentDataEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetPersistentDataEvent;

        public IAsyncResult BeginGetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public string EndGetPersistentData(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public IAsyncResult BeginSetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, string data, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndSetPersistentData(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
