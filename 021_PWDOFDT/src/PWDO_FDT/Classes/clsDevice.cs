namespace PWDO_FDT.Classes
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.Serialization;
    using System.Text;
    using System.Xml;

    using Fdt.Dtm;
    using Fdt.Dtm.Reporting;
    using Fdt.Frame.ImportExport;
    using JALREFEN.Enumerations;
    using JALREFEN.Interfaces;
    using MelmeNix.DtmRuntime.Fdt3;
    using MelmeNix.Runtime;
    using PWDO_FDT.DiagnosisScan;
    using PWDO_FDT.Runtime;

    /// <summary>
    /// The device of a project node: a DTM of the runtime project, placed in the runtime's
    /// topology as the node is in the frame's tree. Its data (the DTM as the runtime exports it,
    /// without its children, which are nodes of their own) is kept in the node's persistent data.
    /// </summary>
    internal class clsDevice
    {
        private const string CROOT = "PWDO_FDT";
        private const string CDTMNODE = "DtmNode";

        private readonly IQuaneVelProjectNode m_Node;
        private readonly IFrameProject m_Project;
        private readonly IDTMListItem m_Item;
        private IDTMProxy m_Proxy = null;

        private clsDevice(IQuaneVelProjectNode node, IFrameProject project, IDTMListItem item)
        {
            m_Node = node;
            m_Project = project;
            m_Item = item;
        }

        internal IQuaneVelProjectNode Node { get { return m_Node; } }

        internal string DtmId { get { return m_Item.DTMID; } }

        internal IDTMListItem Item { get { return m_Item; } }

        /// <summary>
        /// The DTM, started when first needed and kept open while the node is loaded.
        /// </summary>
        internal IDTMProxy Proxy
        {
            get
            {
                if (m_Proxy == null) m_Proxy = m_Item.OpenDTM();
                return m_Proxy;
            }
        }

        #region Create, load, place

        /// <summary>
        /// A new DTM of the device type under the parent device (under none for null).
        /// </summary>
        internal static clsDevice Create(IQuaneVelProjectNode node, IFrameProject project, ITypeInfoProvider typeinfo, clsDevice parent)
        {
            ValidateFit(project, typeinfo, parent);
            IDTMListItem item = project.DTMs.AddDtm(typeinfo);
            return Place(node, project, item, parent);
        }

        /// <summary>
        /// The DTM of a node read from a project file or pasted, from the node's persistent data;
        /// the topology checks its place when it is added there.
        /// </summary>
        internal static clsDevice Import(IQuaneVelProjectNode node, IFrameProject project, string data, clsDevice parent)
        {
            IDTMListItem item = project.DTMs.ImportDTM(ReadData(data));
            return Place(node, project, item, parent);
        }

        private static void ValidateFit(IFrameProject project, ITypeInfoProvider typeinfo, clsDevice parent)
        {
            if (!project.Topology.ValidateFitDTM(typeinfo, parent == null ? null : parent.DtmId))
            {
                throw new InvalidOperationException(typeinfo.Name + " -> " + (parent == null ? "" : parent.Node.Caption));
            }
        }

        private static clsDevice Place(IQuaneVelProjectNode node, IFrameProject project, IDTMListItem item, clsDevice parent)
        {
            try
            {
                if (parent == null)
                {
                    project.Topology.AddDTM(item.DTMID, null, null, true);
                }
                else
                {
                    project.Topology.AddDTM(item.DTMID, parent.DtmId, parent.GetChannel(item.DTMTypeInfo), true);
                }
            }
            catch
            {
                project.DTMs.RemoveDTM(item.DTMID, true);
                throw;
            }
            clsDevice device = new clsDevice(node, project, item);
            if (!string.IsNullOrEmpty(node.Tagname)) device.SetTagname(node.Tagname);
            return device;
        }

        /// <summary>
        /// The communication channel of this device whose protocols the child requires; the
        /// first channel when none names them.
        /// </summary>
        internal string GetChannel(ITypeInfoProvider child)
        {
            CommChannelInfo[] channels = (Proxy.CommChannelInfos ?? new CommChannelInfo[0]).ToArray();
            if (channels.Length == 0) return null;
            CommChannelInfo channel = channels.FirstOrDefault(c => c.SupportedProtocols.Any(p => child.RequiredProtocols.Contains(p)));
            return (channel ?? channels[0]).Id;
        }

        /// <summary>
        /// Puts the DTM under another parent device (under none for null).
        /// </summary>
        internal void Move(clsDevice oldparent, clsDevice newparent)
        {
            ValidateFit(m_Project, m_Item.DTMTypeInfo, newparent);
            m_Project.Topology.MoveDTM(DtmId, oldparent == null ? null : oldparent.DtmId, newparent == null ? null : newparent.DtmId,
                                       newparent == null ? null : newparent.GetChannel(m_Item.DTMTypeInfo), true);
        }

        /// <summary>
        /// The node's tag name that the DTM took last.
        /// </summary>
        internal string Tagname { get; private set; } = "";

        internal void SetTagname(string tagname)
        {
            Proxy.TAG = tagname;
            Tagname = tagname;
        }

        /// <summary>
        /// Deletes the DTM from the runtime project (remove), or only ends it (the frame's project
        /// is closed).
        /// </summary>
        internal void Unload(bool remove, clsDevice parent)
        {
            if (m_Proxy != null)
            {
                if (m_Proxy.IsGUIOpened) m_Proxy.CloseAllGUIs();
                m_Proxy.Dispose();
                m_Proxy = null;
            }
            if (remove)
            {
                m_Project.Topology.RemoveDTM(DtmId, parent == null ? null : parent.DtmId, true);
                if (m_Project.DTMs.Contains(DtmId)) m_Project.DTMs.RemoveDTM(DtmId, true);
            }
            else if (m_Project.DTMs.Contains(DtmId))
            {
                m_Project.DTMs.DisposeDTM(DtmId, true);
            }
        }

        #endregion

        #region Persistent data

        /// <summary>
        /// The node's persistent data: the DTM exported by the runtime, without its children (in
        /// the XML of the data contract serializer, with the types of its parts).
        /// </summary>
        internal string GetData()
        {
            // an online DTM is exported with ExportEvenOnline, which only the topology export takes
            DtmNode dtmnode = m_Proxy != null && m_Proxy.IsOnline ? OnlineExport.Export(m_Project.Topology, DtmId) : m_Project.DTMs.ExportDTM(DtmId);
            if (dtmnode.ChannelNodes != null)
            {
                foreach (CommunicationChannelNode channel in dtmnode.ChannelNodes)
                {
                    if (channel.ChildDtmNodes != null) channel.ChildDtmNodes.Clear();
                }
            }
            StringBuilder text = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                writer.WriteStartElement(CROOT);
                writer.WriteAttributeString("DtmId", DtmId);
                writer.WriteAttributeString("DeviceType", m_Node.CatalogueObject == null ? "" : m_Node.CatalogueObject.Id);
                writer.WriteStartElement(CDTMNODE);
                new NetDataContractSerializer().WriteObject(writer, dtmnode);
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            return text.ToString();
        }

        /// <summary>
        /// The export of one node by the runtime's topology export, waited for.
        /// </summary>
        private class OnlineExport : ITopologyExportProgress
        {
            private readonly string m_DtmId;
            private DtmNode m_Result;
            private MelmeNix.Runtime.Exceptions.RuntimeFrameException m_Error;
            private bool m_Done;

            private OnlineExport(string dtmid) { m_DtmId = dtmid; }

            internal static DtmNode Export(ITopology topology, string dtmid)
            {
                OnlineExport export = new OnlineExport(dtmid);
                topology.Export(export, dtmid, false, new ExportBehavior { ExportEvenOnline = true });
                if (!clsFdtRuntime.Wait(() => export.m_Done)) throw new TimeoutException(dtmid);
                if (export.m_Result == null) throw (Exception)export.m_Error ?? new InvalidDataException(dtmid);
                return export.m_Result;
            }

            public bool ExportStart(int numberOfNodesToExport) { return true; }

            public void ExportEnd(TopologyImportExport exportData) { m_Done = true; }

            public bool ExportedNode(ITopologyNode topologyNode, IDTMListItem dtmListItem, DtmNode dtmExportData)
            {
                if (topologyNode.NodeID == m_DtmId) m_Result = dtmExportData;
                return true;
            }

            public bool ExportNodeError(ITopologyNode topologyNode, IDTMListItem dtmListItem, MelmeNix.Runtime.Exceptions.RuntimeFrameException occurredException)
            {
                if (topologyNode.NodeID == m_DtmId) m_Error = occurredException;
                return true;
            }
        }

        /// <summary>
        /// Reads the DTM from a node's persistent data; data that is none of the add-in's gives
        /// InvalidProjectFile.
        /// </summary>
        internal static DtmNode ReadData(string data)
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(data);
                XmlElement elem = doc.DocumentElement[CDTMNODE];
                if (doc.DocumentElement.Name != CROOT || elem == null) throw new InvalidDataException(CROOT);
                using (XmlReader reader = new XmlNodeReader(elem.FirstChild))
                {
                    return (DtmNode)new NetDataContractSerializer().ReadObject(reader);
                }
            }
            catch (Exception ex) when (ex is XmlException || ex is InvalidDataException || ex is SerializationException || ex is InvalidCastException || ex is NullReferenceException)
            {
                throw new clsMessageException(enumMessage.InvalidProjectFile, ex);
            }
        }

        #endregion

        #region Online

        internal bool Connect()
        {
            IDTMProxy proxy = Proxy;
            if (!proxy.IsOnline) proxy.GoOnline(ConnectMode.Normal);
            return clsFdtRuntime.Wait(() => proxy.IsOnline || proxy.DTMState == DTMStateEnum.communicationDisturbed) && proxy.IsOnline;
        }

        internal bool Disconnect()
        {
            IDTMProxy proxy = Proxy;
            if (proxy.IsOnline) proxy.GoOffline(false);
            return clsFdtRuntime.Wait(() => !proxy.IsOnline);
        }

        /// <summary>
        /// Reads the parameters of the device into the DTM.
        /// </summary>
        internal bool Upload()
        {
            bool? success = null;
            IDTMProxy proxy = Proxy;
            DTMUploadFinishedEventHandler handler = (s, dtmid, ok) => success = ok;
            proxy.Events.DTMUploadFinished += handler;
            try
            {
                proxy.UploadParameters();
                return clsFdtRuntime.Wait(() => success.HasValue) && success.Value;
            }
            catch (MelmeNix.Runtime.Exceptions.DTMFunctionNotSupportedException)
            {
                // a DTM without parameter upload (a bus master) has none to read
                return true;
            }
            finally
            {
                proxy.Events.DTMUploadFinished -= handler;
            }
        }

        /// <summary>
        /// Writes the parameters of the DTM into the device.
        /// </summary>
        internal bool Download()
        {
            bool? success = null;
            IDTMProxy proxy = Proxy;
            DTMDownloadFinishedEventHandler handler = (s, dtmid, ok) => success = ok;
            proxy.Events.DTMDownloadFinished += handler;
            try
            {
                proxy.DownloadParameters();
                return clsFdtRuntime.Wait(() => success.HasValue) && success.Value;
            }
            catch (MelmeNix.Runtime.Exceptions.DTMFunctionNotSupportedException)
            {
                // a DTM without parameter download (a bus master) has none to write
                return true;
            }
            finally
            {
                proxy.Events.DTMDownloadFinished -= handler;
            }
        }

        /// <summary>
        /// The diagnosis state from the status the device reports (an FDT 2 or FDT 3 device its
        /// diagnosis octets, an FDT 1.2 device its device status).
        /// </summary>
        internal QuaneVelEnumProjectNodeDiagnosisState GetDiagnosis()
        {
            if (!Proxy.IsOnline) return QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED;
            if (Proxy is IFDT12xDTMProxy) return GetDiagnosis(((IFDT12xDTMProxy)Proxy).DeviceStatus);
            DeviceStatus status;
            if (Proxy is IFDT2DTMProxy) status = ((IFDT2DTMProxy)Proxy).DeviceStatus;
            else if (Proxy is IFdt3DtmProxy) status = ((IFdt3DtmProxy)Proxy).DeviceStatus;
            else return QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED;
            if (status == null) return QuaneVelEnumProjectNodeDiagnosisState.DIAGNOSIS_PASSIVE;
            return clsDiagnosisState.GetState(status.DiagnosisOctets);
        }

        private static QuaneVelEnumProjectNodeDiagnosisState GetDiagnosis(DeviceStatusEnum status)
        {
            switch (status)
            {
                case DeviceStatusEnum.ok: return QuaneVelEnumProjectNodeDiagnosisState.DIAGNOSIS_ACTIVE;
                case DeviceStatusEnum.warning: return QuaneVelEnumProjectNodeDiagnosisState.MAINTENANCE_REQUIRED;
                case DeviceStatusEnum.invalid: return QuaneVelEnumProjectNodeDiagnosisState.OUT_OF_SPECIFICATION;
                case DeviceStatusEnum.simulated: return QuaneVelEnumProjectNodeDiagnosisState.CHECK_FUNCTION;
                case DeviceStatusEnum.error:
                case DeviceStatusEnum.notPresent: return QuaneVelEnumProjectNodeDiagnosisState.FAILURE;
                // a DTM without online diagnosis reports none
                default: return QuaneVelEnumProjectNodeDiagnosisState.DIAGNOSIS_PASSIVE;
            }
        }

        /// <summary>
        /// The reports the DTM offers (those of its report groups too).
        /// </summary>
        internal List<ExecutableReport> GetReports()
        {
            List<ExecutableReport> reports = new List<ExecutableReport>();
            ReportInfo info;
            try
            {
                info = Proxy.AvailableReports;
            }
            catch (MelmeNix.Runtime.Exceptions.DTMFunctionNotSupportedException)
            {
                // a DTM without reporting offers no reports
                return reports;
            }
            if (info != null) AddReports(info.AvailableReports, reports);
            return reports;
        }

        private static void AddReports(IEnumerable<ReportItem> items, List<ExecutableReport> reports)
        {
            if (items == null) return;
            foreach (ReportItem item in items)
            {
                if (item is ExecutableReport) reports.Add((ExecutableReport)item);
                if (item is ReportGroup) AddReports(((ReportGroup)item).ReportItems, reports);
            }
        }

        /// <summary>
        /// The report of the device (its first one for no id): the file the DTM writes into the
        /// given folder, or the text it hands back.
        /// </summary>
        internal string GetReport(int? reportid)
        {
            List<ExecutableReport> reports = GetReports();
            if (!reportid.HasValue && reports.Count > 0) reportid = reports[0].ReportId;
            if (!reportid.HasValue) return "";
            string folder = Path.Combine(Path.GetTempPath(), "PWDO_FDT", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                string report = Proxy.GetReport(reportid.Value, new Uri(folder + Path.DirectorySeparatorChar));
                if (!string.IsNullOrEmpty(report) && File.Exists(report)) return File.ReadAllText(report);
                string written = Directory.GetFiles(folder).FirstOrDefault();
                if (written != null) return File.ReadAllText(written);
                return report ?? "";
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        #endregion
    }
}
