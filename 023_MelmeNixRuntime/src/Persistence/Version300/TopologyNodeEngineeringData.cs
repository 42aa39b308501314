/*
 * Reads one topology node's cached engineering data from a formatter stream. Writing is rejected.
 * The stream starts with the node type and a version, and the type selects the middle section: a
 * CommChannelNode carries a caption and a nested DataContractSerializer payload of bus categories,
 * and a DTMNode carries channel IDs. Both layouts then share a tail of node id, child ids and
 * parent ids. Any other type, or an unsupported version, throws EngineeringDataReadException
 * partway through, leaving fields read so far assigned.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;

using MelmeNix.Runtime.Data;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Persistence.Version300
{
    internal sealed class TopologyNodeEngineeringData : EngineeringDataBase
    {
        #region c'tor
        /// <summary>
        /// Defaults keep the properties that one branch never reads non-null. A channel node keeps
        /// an empty ChannelIDs list, and a DTMNode keeps an empty caption and an empty protocol
        /// array.
        /// </summary>
        public TopologyNodeEngineeringData()
        {
            ChannelCaption = string.Empty;
            SupportedProtocols = new Fdt.BusCategory[0];
            ChannelIDs = new List<string>();
            ChildNodes = new List<string>();
            ParentNodes = new List<string>();
        }

        /// <summary>
        /// The id given here is overwritten when Deserialize reads the node id from the stream.
        /// </summary>
        public TopologyNodeEngineeringData(string nodeId)
            : this()
        {
            NodeId = nodeId;
        }
        #endregion

        #region public properties
        public string NodeId { get; private set; }
        public IList<string> ParentNodes { get; private set; }
        public IList<string> ChildNodes { get; private set; }
        public string ChannelCaption { get; set; }
        public Fdt.BusCategory[] SupportedProtocols { get; set; }
        public IList<string> ChannelIDs { get; set; }

        /// <summary>
        /// The setter routes through OnDataChanged, which does nothing in the base class.
        /// Deserialize writes the backing field directly.
        /// </summary>
        public TopologyNodeType Type
        {
            get
            {
                return _type;
            }

            set
            {
                _type = value;
                OnDataChanged("Type");
            }
        }
        #endregion

        #region methods overridden from EngineeringDataBase
        protected override void Serialize(IFormatter formatter, Stream stream)
        {
            throw new InvalidOperationException("Only Deserialize is supported.");
        }

        protected override void Deserialize(IFormatter formatter, Stream stream)
        {
            // The type is read before the version because the meaning of the version depends on
            // the node type.
            _type = (TopologyNodeType)formatter.Deserialize(stream);
            int version = (int)formatter.Deserialize(stream);
            switch (_type)
            {
                case TopologyNodeType.CommChannelNode:
                    const int highestSupportedChannelNodeVersion = 2;
                    // Any version up to 2 is accepted, and versions 1 and 2 are read identically.
                    if (version > highestSupportedChannelNodeVersion)
                    {
                        string message = string.Format(CultureInfo.InvariantCulture,
                            PersistenceResources.WrongChannelNodeVersion, highestSupportedChannelNodeVersion, version);
                        throw new EngineeringDataReadException(null, message);
                    }
                    ChannelCaption = (string)formatter.Deserialize(stream);

                    // The protocols arrive as raw bytes that are parsed separately from the outer
                    // formatter.
                    byte[] serializedProtocols = (byte[])formatter.Deserialize(stream);
                    using (var memStream = new MemoryStream(serializedProtocols))
                    {
                        // The serializer's type comes from the current SupportedProtocols
                        // instance. The constructor sets that to an empty BusCategory array, so an
                        // array of that type is read.
                        var ser = new DataContractSerializer(SupportedProtocols.GetType());
                        SupportedProtocols = (Fdt.BusCategory[])ser.ReadObject(memStream);
                    }
                    break;
                case TopologyNodeType.DTMNode:
                    const int highestSupportedTopologyNodeVersion = 1;
                    // DTMNode data must be exactly version 1.
                    if (version != highestSupportedTopologyNodeVersion)
                    {
                        string message = string.Format(CultureInfo.InvariantCulture,
                            PersistenceResources.WrongTopologyNodeVersion, highestSupportedTopologyNodeVersion, version);
                        throw new EngineeringDataReadException(null, message);
                    }
                    object channelIDs = formatter.Deserialize(stream);
                    // A generic string list is used as-is, while a StringCollection is copied into
                    // a new List. Any other object leaves ChannelIDs at its previous value.
                    if(channelIDs is IList<string>)
                    {
                        ChannelIDs = (IList<string>)channelIDs;
                    }
                    else if(channelIDs is StringCollection)
                    {
                        ChannelIDs = new List<string>();
                        foreach(string id in (StringCollection)channelIDs)
                        {
                            ChannelIDs.Add(id);
                        }
                    }
                    break;
                default:
                    // An unknown type throws before the shared tail, so NodeId and the child and
                    // parent lists are not read.
                    throw new EngineeringDataReadException(null, PersistenceResources.WrongNodeType);
            }
            // This shared tail follows either branch and must be read in the order id, children,
            // parents.
            NodeId = (string)formatter.Deserialize(stream);
            StringCollection children = (StringCollection)formatter.Deserialize(stream);
            ChildNodes = new List<string>();
            foreach (string child in children)
            {
                ChildNodes.Add(child);
            }

            // Parents are copied into a new List just as children are, replacing the constructor
            // defaults.
            StringCollection parents = (StringCollection) formatter.Deserialize(stream);
            ParentNodes = new List<string>();
            foreach(string parent in parents)
            {
                ParentNodes.Add(parent);
            }
        }
        #endregion

        #region private fields
        private TopologyNodeType _type;
        #endregion
    }
}
