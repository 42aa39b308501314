/*
 * Presents one device type entry of the runtime's DTM catalog through the frame's catalogue node
 * interface. Most properties read the entry on every access, giving empty strings where the entry
 * has no DTM, while the classification group is built once at construction. The add-in itself
 * serves as the device object. Visibility is the only state that changes: BeginSetVisible stores
 * it and raises both visibility events, and every Begin call returns a result already completed
 * through clsAsync, which the matching End call reads back.
 */
namespace PWDO_FDT.Classes
{
    using System;
    using System.Collections.ObjectModel;
    using System.Drawing;
    using System.Linq;

    using JALREFEN.Classes;
    using JALREFEN.Enumerations;
    using JALREFEN.EventArgs;
    using JALREFEN.Interfaces;
    using MelmeNix.Runtime;

    /// <summary>
    /// A device type of the runtime's DTM catalog as the frame's device catalogue shows it.
    /// </summary>
    internal class clsCatalogueNode : IQuaneVelCatalogueNode
    {
        private readonly clsPWDOFDT m_Addin;
        private readonly IDeviceTypeInfoEntry m_Entry;
        private readonly string m_Group;
        /// <summary>
        /// Starts visible; only BeginSetVisible changes it.
        /// </summary>
        private bool m_Visible = true;

        internal clsCatalogueNode(clsPWDOFDT addin, IDeviceTypeInfoEntry entry)
        {
            m_Addin = addin;
            m_Entry = entry;
            // Built once here; a null classification array gives an empty group. Example:
            // classifications "Sensor" and "Flow" give "Sensor, Flow".
            m_Group = string.Join(", ", (entry.Classifications ?? new IDeviceClassificationEntry[0]).Select(c => c.Classification));
        }

        internal IDeviceTypeInfoEntry Entry { get { return m_Entry; } }

        /// <summary>
        /// The id of a device type in the catalogue and in the project file.
        /// </summary>
        internal static string GetId(IDeviceTypeInfoEntry entry)
        {
            // Format "B" gives the GUID in braces with hyphens, then upper case, for example
            // {3F2504E0-4F89-11D3-9A0C-0305E82C3301}, so ids compare the same whatever case the
            // GUID text would have had.
            return entry.Id.ToString("B").ToUpperInvariant();
        }

        private static ReadOnlyCollection<QuaneVelProtocol> Protocols(IProtocolEntry[] protocols)
        {
            // Builds a new list on each call; a null array gives an empty collection. Protocol ids
            // use the same braced upper-case form as GetId.
            return (protocols ?? new IProtocolEntry[0]).Select(p => new QuaneVelProtocol(p.ProtocolId.ToString("B").ToUpperInvariant(), p.Name)).ToList().AsReadOnly();
        }

        public string Id { get { return GetId(m_Entry); } }
        public string Version { get { return m_Entry.Version; } }
        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWCATALOGUENODE; } }
        public bool Changed { get { return false; } }
        /// <summary>
        /// The DTM's name when the entry has a DTM, otherwise the device type's own name.
        /// </summary>
        public string Description { get { return m_Entry.DTM == null ? m_Entry.Name : m_Entry.DTM.Name; } }
        public Bitmap DeviceBitmap { get { return null; } }
        public IQuaneVelDescriptor DeviceObject { get { return m_Addin; } }
        /// <summary>
        /// Taken from IdVersion, not the braced GUID that Id returns.
        /// </summary>
        public string DeviceTypeId { get { return m_Entry.IdVersion; } }
        public string FDTDeviceType { get { return m_Entry.DTMType.ToString(); } }
        public string DeviceTypeVersion { get { return m_Entry.Version; } }
        public string DeviceTypeVersionDate { get { return m_Entry.Date; } }
        /// <summary>
        /// This and the other DTM-based values below are empty strings when the entry has no DTM.
        /// </summary>
        public string DTMVersion { get { return m_Entry.DTM == null ? "" : m_Entry.DTM.Version; } }
        public string DTMVersionDate { get { return m_Entry.DTM == null ? "" : m_Entry.DTM.Date; } }
        public string DTMId { get { return m_Entry.DTM == null ? "" : m_Entry.DTM.DtmTypeId.ToString("B").ToUpperInvariant(); } }
        public string Group { get { return m_Group; } }
        public Icon Icon { get { return m_Entry.DeviceIcon; } }
        public string Name { get { return m_Entry.Name; } }
        public bool PrivateNode { get { return false; } }
        public string ProgId { get { return m_Entry.DTM == null ? "" : m_Entry.DTM.Name; } }
        public string DtmRootPath { get { return m_Entry.DTM == null ? "" : m_Entry.DTM.DtmRootPath; } }
        /// <summary>
        /// Both protocol lists are rebuilt from the entry on every read.
        /// </summary>
        public ReadOnlyCollection<QuaneVelProtocol> RequiredProtocols { get { return Protocols(m_Entry.RequiredProtocols); } }
        /// <summary>
        /// Empty when the entry gives no FDT version.
        /// </summary>
        public string SpecVersion { get { return m_Entry.FdtVersion == null ? "" : m_Entry.FdtVersion.ToString(); } }
        public ReadOnlyCollection<QuaneVelProtocol> SupportedProtocols { get { return Protocols(m_Entry.SupportedProtocols); } }
        public string Vendor { get { return m_Entry.Vendor == null ? "" : m_Entry.Vendor.Name; } }
        public bool Visible { get { return m_Visible; } }

        /// <summary>
        /// A DTM works offline and online with its device; only a communication DTM (one that
        /// offers protocols) scans for the devices under it. The frame's own communication and
        /// generic device types are none of the add-in's.
        /// </summary>
        public bool UseCaseSupported(QuaneVelEnumDeviceUseCase usecase)
        {
            switch (usecase)
            {
                case QuaneVelEnumDeviceUseCase.ID_FRAMECOMMUNICTION:
                case QuaneVelEnumDeviceUseCase.ID_IS_GENERIC:
                    return false;
                case QuaneVelEnumDeviceUseCase.ID_SCAN_UPLOAD:
                    // True only when at least one protocol is supported; a null protocol array
                    // also gives false.
                    return SupportedProtocols.Count > 0;
                default:
                    return true;
            }
        }

        public event EventHandler<QuaneVelEventBaseArgs> ChangedEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetVisibleEvent;
        public event EventHandler<QuaneVelEventBaseArgs> VisibleEvent;
        public event EventHandler<QuaneVelEventActionPersistentDataArgs> GetPersistentDataEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> SetPersistentDataEvent;

        public IAsyncResult BeginSetVisible(string invokeid, bool visible, AsyncCallback callback, object state)
        {
            // Stored before the events are raised, so handlers already read the new Visible value.
            m_Visible = visible;
            VisibleEvent?.Invoke(this, new QuaneVelEventBaseArgs());
            SetVisibleEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            // Completes at once with true; EndSetVisible reads that value back.
            return clsAsync.Completed(true, callback, state);
        }

        public bool EndSetVisible(IAsyncResult asyncResult)
        {
            // Casts to AsyncResult<bool>, so it takes only a result made with a bool value.
            return clsAsync.End<bool>(asyncResult);
        }

        /// <summary>
        /// A device type keeps no data of its own.
        /// </summary>
        public IAsyncResult BeginGetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, AsyncCallback callback, object state)
        {
            // Completes at once with an empty string, whatever the descriptor.
            return clsAsync.Completed("", callback, state);
        }

        public string EndGetPersistentData(IAsyncResult asyncResult)
        {
            return clsAsync.End<string>(asyncResult);
        }

        public IAsyncResult BeginSetPersistentData(string invokeid, IQuaneVelDescriptor Descriptor, string data, AsyncCallback callback, object state)
        {
            // The data is not kept, and the result is false.
            return clsAsync.Completed(false, callback, state);
        }

        public bool EndSetPersistentData(IAsyncResult asyncResult)
        {
            return clsAsync.End<bool>(asyncResult);
        }
    }
}
