/*
 * Edits and queries the logical tree of DTMs in a project. Nodes are addressed by node ID together
 * with a parent node and, where relevant, a communication channel ID. Most structural changes come
 * as a Validate method paired with an action that takes a validate flag. Import, export and
 * switching online or offline also go through node IDs.
 */
using Fdt.Dtm;
using Fdt.Frame.ImportExport;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// The logical topology of the DTMs in a project.
    /// </summary>
    public interface ITopology
    {
        ITopologyNodeCollection RootNodes { get; }
        ITopologyNodeCollection AllNodes { get; }
        ITopologyEvents Events { get; }
        /// <summary>
        /// Takes a device type rather than a DTM ID, so a fit can be checked before any instance
        /// exists.
        /// </summary>
        bool ValidateFitDTM(ITypeInfoProvider dtmDeviceTypeInfo, string parentNodeId);
        bool ValidateAddDTM(string dtmId, string parentNodeId, string parentChannelId);
        /// <summary>
        /// The predecessor node ID fixes the position among the parent's children.
        /// </summary>
        bool ValidateAddDTM(string dtmId, string parentNodeId, string parentChannelId, string predecessorNodeId);
        IDTMTopologyNode AddDTM(string dtmId, string parentNodeId, string parentChannelId, bool validateAdd);
        IDTMTopologyNode AddDTM(string dtmId, string parentNodeId, string parentChannelId, string predecessorNodeId, bool validateAdd);
        /// <summary>
        /// Variant that takes an add action value in place of the validate flag.
        /// </summary>
        IDTMTopologyNode AddDTM(string dtmId, string parentNodeId, string parentChannelId, DTMAddActionEnum addAction);
        bool ValidateRemoveDTM(string dtmNodeId, string parentNodeId);
        /// <summary>
        /// notifyParent defaults to true, so callers opt out only by passing false.
        /// </summary>
        void RemoveDTM(string dtmNodeId, string parentNodeId, bool validateRemove, bool notifyParent = true);
        void MoveDTM(string dtmNodeId, string sourceParentNodeId, string destinationParentNodeId, string destinationParentChannelId, bool validate);
        void MoveDTM(string dtmNodeId, string sourceParentNodeId, string destinationParentNodeId, string destinationParentChannelId, string newPredecessorNodeId, bool validate);
        bool ValidateRepositionDTM(string dtmNodeId, string parentNodeId, string newPredecessorNodeId);
        void RepositionDTM(string dtmNodeId, string parentNodeId, string newPredecessorNodeId, bool validate);
        /// <summary>
        /// Pairs with UnregisterCommChannel, which takes the channel node's ID rather than the
        /// channel ID.
        /// </summary>
        ICommChannelNode RegisterCommChannel(string channelId);
        void UnregisterCommChannel(string commChannelNodeId);
        void Export(ITopologyExportProgress callback, string startNodeId, bool topologyInfoOnly);
        void Export(ITopologyExportProgress callback, string startNodeId, bool topologyInfoOnly, ExportBehavior behavior);
        void Import(ITopologyImportProgress callback, TopologyImportExport importData, string parentNodeId, string parentChannelId, bool topologyInfoOnly);
        void Import(ITopologyImportProgress callback, TopologyImportExport importData, string parentNodeId, string parentChannelId, bool topologyInfoOnly, ImportBehavior behavior);
        void SetDtmOnline(ConnectMode connectMode, DeviceTypeCheckMode deviceTypeCheckMode, string dtmNodeId, string parentNodeId);
        void SetDtmOffline(string dtmNodeId, bool forced);
        bool ValidateReplaceDtm(string dtmNodeId, ITypeInfoProvider newType);
        void ReplaceDtm(string dtmNodeId, ITypeInfoProvider newType);
    }
}
