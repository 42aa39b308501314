/*
 * Holds one topology node's engineering data and its record. A node built over an existing record
 * gets its data when it is refreshed. A new node carries a factory instead, and EnsureRecord,
 * called from both SaveData overrides, creates, registers and locks the record on first write. The
 * parent and child NodeIdLists are rebuilt from the current data each time SetEngineeringData
 * runs. Deserialize tries the 3.1.0 format, then a 3.0.0 conversion.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Persistence.Version310;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime.Data
{
    /// <summary>
    /// Data of one topology node (a DTM node or a communication channel node) kept in a topology record of the
    /// project database, as topology engineering data in the 3.1.0 stream format.
    /// </summary>
    internal class TopologyNodeData : DatabaseInteractor, ITopologyChannelNodeData
    {
        private TopologyNodeEngineeringData engineeringData;
        private NodeIdList parentNodes;
        private NodeIdList childNodes;
        /// <summary>
        /// An override kept only in memory, because Serialize writes engineeringData alone and this
        /// field is not part of it.
        /// </summary>
        private string channelId;
        /// <summary>
        /// Not part of engineeringData, so it is not serialized.
        /// </summary>
        private int supportedFdtMajorVersion;

        /// <summary>
        /// Null for a node built over an existing record, and EnsureRecord then never creates one.
        /// </summary>
        private readonly Func<ITopologyRecord2> createRecord;

        public TopologyNodeData(IDataInfoProvider helper, ITopologyRecord2 record)
            : base(helper, record)
        {
            // Starts as empty data carrying the record's node id until the data is read.
            SetEngineeringData(new TopologyNodeEngineeringData(record.NodeID));
        }

        /// <summary>
        /// A new node whose topology record is made when its data is first written: a node that is never written
        /// (a preliminary node of a DTM that does not go into the topology) leaves no record.
        /// </summary>
        public TopologyNodeData(IDataInfoProvider helper, string nodeId, Func<ITopologyRecord2> createRecord)
            : base(helper, null)
        {
            this.createRecord = createRecord;
            SetEngineeringData(new TopologyNodeEngineeringData(nodeId));
        }

        /// <summary>Whether the node has a record in the project database.</summary>
        public bool HasRecord
        {
            // Also false after Dispose, which clears DbRecord.
            get { return DbRecord != null; }
        }

        public ICustomAttributes CustomAttributes
        {
            get { return GetCustomAttributes(); }
        }

        public NodeIdList ParentNodes
        {
            get { return parentNodes; }
        }

        public string NodeId
        {
            get { return engineeringData.NodeId; }
        }

        public IList<string> ChannelIDs
        {
            get { return engineeringData.ChannelIDs; }
        }

        public IList<string> ChannelLabels
        {
            get { return engineeringData.ChannelLabels; }
        }

        public NodeIdList ChildNodes
        {
            get { return childNodes; }
        }

        public DtmRuntime.Data.TopologyNodeType Type
        {
            // Converts through int, so both enums must keep the same numeric values.
            get { return (DtmRuntime.Data.TopologyNodeType)(int)engineeringData.Type; }
            set { engineeringData.Type = (Persistence.Version310.TopologyNodeType)(int)value; }
        }

        /// <summary>Id of the channel (a channel node holds it in the ids of its channels).</summary>
        public string ChannelId
        {
            // An explicit value wins. Otherwise the first channel id is used, and with no channels
            // the result is null.
            get { return channelId ?? engineeringData.ChannelIDs.FirstOrDefault(); }
            set { channelId = value; }
        }

        public string ChannelCaption
        {
            get { return engineeringData.ChannelCaption; }
            set { engineeringData.ChannelCaption = value; }
        }

        public IReadOnlyCollection<BusProtocol> SupportedProtocols
        {
            get
            {
                var protocols = engineeringData.SupportedProtocols;
                // Missing protocols give an empty list, and each read builds a new read-only list.
                return (protocols ?? new Fdt.BusCategory[0]).Select(p => new BusProtocol(p.ProtocolId, p.Name)).ToList().AsReadOnly();
            }

            set
            {
                // Null is stored as null. Every other protocol is stored with the Supported
                // category.
                engineeringData.SupportedProtocols = value == null ? null
                    : value.Select(p => new Fdt.BusCategory(p.ProtocolId, p.Name, Fdt.BusCategory.CategoryType.Supported)).ToArray();
            }
        }

        public int SupportedFdtMajorVersion
        {
            get { return supportedFdtMajorVersion; }
            set { supportedFdtMajorVersion = value; }
        }

        protected override void DisposeInternal()
        {
            if (DbRecord != null)
            {
                ComObjectHelper.ReleaseComObject(DbRecord);
                DbRecord = null;
            }
        }

        protected override void LoadData(out byte[] data)
        {
            data = ((ITopologyRecord2)DbRecord).LoadEngineeringData();
        }

        protected override void SaveData(byte[] data)
        {
            // Creates the record before the first write so that the write has a target.
            EnsureRecord();
            ((ITopologyRecord2)DbRecord).SaveEngineeringData(data);
        }

        protected override void LoadData(out string data)
        {
            data = ((ITopologyRecord2)DbRecord).LoadCustomAttributes();
        }

        protected override void SaveData(string data)
        {
            EnsureRecord();
            ((ITopologyRecord2)DbRecord).SaveCustomAttributes(data);
        }

        private void EnsureRecord()
        {
            // Does nothing once a record exists, or when the node has no factory.
            if (DbRecord == null && createRecord != null)
            {
                DbRecord = createRecord();
                RegisterEvents();
                LockExclusive();
            }
        }

        protected override byte[] Serialize()
        {
            return EngineeringDataWriter.Write(engineeringData);
        }

        protected override void Deserialize(byte[] data)
        {
            var loaded = new TopologyNodeEngineeringData();
            try
            {
                loaded.Deserialize(data);
            }
            catch (Exception readError)
            {
                // Any exception from the 3.1.0 read leads to the 3.0.0 attempt.
                loaded = FromVersion300(data, readError);
            }

            SetEngineeringData(loaded);
        }

        /// <summary>Topology node data of format 3.0.0; its channel ids serve as labels.</summary>
        private static TopologyNodeEngineeringData FromVersion300(byte[] data, Exception readError)
        {
            var old = new Persistence.Version300.TopologyNodeEngineeringData();
            try
            {
                old.Deserialize(data);
            }
            catch (Exception)
            {
                // The caller receives the 3.1.0 read error, not the 3.0.0 one.
                throw readError;
            }

            // Null 3.0.0 protocols become an empty array.
            var converted = new TopologyNodeEngineeringData(old.NodeId)
            {
                Type = (Persistence.Version310.TopologyNodeType)(int)old.Type,
                ChannelCaption = old.ChannelCaption,
                SupportedProtocols = old.SupportedProtocols ?? new Fdt.BusCategory[0]
            };
            // Example: ids "A" and "B" give ChannelIDs [A, B] and ChannelLabels [A, B].
            foreach (string channelId in old.ChannelIDs ?? new List<string>())
            {
                converted.ChannelIDs.Add(channelId);
                converted.ChannelLabels.Add(channelId);
            }

            foreach (string child in old.ChildNodes ?? new List<string>())
            {
                converted.ChildNodes.Add(child);
            }

            foreach (string parent in old.ParentNodes ?? new List<string>())
            {
                converted.ParentNodes.Add(parent);
            }

            return converted;
        }

        private void SetEngineeringData(TopologyNodeEngineeringData data)
        {
            engineeringData = data;
            // New lists over the new data, so lists fetched earlier from ParentNodes or ChildNodes
            // stay with the replaced data.
            parentNodes = new NodeIdList(data.ParentNodes);
            childNodes = new NodeIdList(data.ChildNodes);
        }
    }
}
