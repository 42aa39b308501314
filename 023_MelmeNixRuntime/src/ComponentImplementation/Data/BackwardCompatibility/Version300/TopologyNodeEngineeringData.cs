/*
 * Describes one topology node, either a communication channel or a DTM, and converts it to and
 * from the binary stream. The layout is: node type as an int, a per-type version, the
 * type-specific fields, then the node ID, child IDs and parent IDs as StringCollections. Channel
 * nodes store a caption and their bus categories as a DataContractSerializer byte array. DTM nodes
 * store their channel ID list. Only the Type setter raises DataChanged.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Network;
using Fdt.FrameComponent.Utilities;

using MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.TypeBinders;
using MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.TypeBinders.ObfuscationTypeBinders;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;


namespace MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.Version300
{
    internal sealed class TopologyNodeEngineeringData : EngineeringDataBase
    {
        /// <summary>
        /// Every list and array starts non-null. This lets Serialize call ToArray and GetType on
        /// them, and lets channel deserialization take its array type from SupportedProtocols.
        /// </summary>
        public TopologyNodeEngineeringData()
        {
            ChannelCaption = String.Empty;
            SupportedProtocols = new BusCategory[0];
			ChannelIDs = new List<string>();
			ChildNodes = new List<string>();
			ParentNodes = new List<string>();
        }

        public TopologyNodeEngineeringData(string nodeId)
            : this()
        {
            NodeId = nodeId;
        }


		public string NodeId { get; private set; }

		public IList<string> ParentNodes { get; private set; }

		public IList<string> ChildNodes { get; private set; }

		public string ChannelCaption { get; set; }

		public BusCategory[] SupportedProtocols { get; set; }

		public IList<string> ChannelIDs { get; set; }


		private TopologyNodeType _type;
        internal TopologyNodeType Type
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


		protected override void Serialize(IFormatter formatter, Stream stream)
		{
			// The type is written before the version, so a reader learns which layout follows
			// before reading anything else.
			formatter.Serialize(stream, (int)_type);

			switch (_type)
			{
				case TopologyNodeType.CommChannelNode:
					{
						// serialize channel node
						formatter.Serialize(stream, 2);

						formatter.Serialize(stream, ChannelCaption);

						// The serializer is built for the array's runtime type, and Deserialize
						// rebuilds it the same way from SupportedProtocols.
						var busCategoryArrSerializer = new DataContractSerializer(SupportedProtocols.GetType());

						using (var dcStream = new MemoryStream())
						{
							busCategoryArrSerializer.WriteObject(dcStream, SupportedProtocols);
							formatter.Serialize(stream, dcStream.ToArray());
						}
						break;
					}

				case TopologyNodeType.DTMNode:
					{
						// serialize DTM node
						formatter.Serialize(stream, 1);
						formatter.Serialize(stream, ChannelIDs);
						break;
					}

				default:
					{
						// Only channel and DTM nodes can be written. For any other type, the type
						// int has already gone into the stream when this throws.
						throw new NotSupportedException(DataLayerMessagesResources.WrongNodeType);
					}
			}

			formatter.Serialize(stream, NodeId);

			// child nodes
			var childNodes = new StringCollection();
			childNodes.AddRange(ChildNodes.ToArray());
			formatter.Serialize(stream, childNodes);

			// parent nodes
			var parentNodes = new StringCollection();
			parentNodes.AddRange(ParentNodes.ToArray());
			formatter.Serialize(stream, parentNodes);
		}

		protected override void Deserialize(IFormatter formatter, Stream stream)
		{
			_type = (TopologyNodeType)formatter.Deserialize(stream);
			var version = (int)formatter.Deserialize(stream);

			switch (_type)
			{
				case TopologyNodeType.CommChannelNode:
					{
						// Channel versions up to 2 are accepted. For example, a stored version 3
						// throws with expected 2 and found 3 in the message.
						if (version > 2)
						{
							string message = string.Format(System.Globalization.CultureInfo.InvariantCulture, DataLayerMessagesResources.WrongChannelNodeVersion, 2, version);
							throw new EngineeringDataReadException(null, message);
						}

						ChannelCaption = (string)formatter.Deserialize(stream);

						var buffer = (byte[])formatter.Deserialize(stream);
						using (var busAddressArr = new MemoryStream(buffer))
						{
							// The type comes from the current SupportedProtocols value, which is
							// the constructor's empty BusCategory[] unless it was replaced.
							// SupportedProtocols must therefore be non-null before this runs.
							var busCategoryArrSerializer = new DataContractSerializer(SupportedProtocols.GetType());
							SupportedProtocols = (BusCategory[])busCategoryArrSerializer.ReadObject(busAddressArr);
						}
					}
					break;

				case TopologyNodeType.DTMNode:
					{
						// graph isomorphic format from build 1072: Version = 1   -- old version
						if (version != 1)
						{
							string message = string.Format(System.Globalization.CultureInfo.InvariantCulture, DataLayerMessagesResources.WrongTopologyNodeVersion, 1, version);
							throw new EngineeringDataReadException(null, message);
						}

						// The channel list may come back as an IList<string> or as a
						// StringCollection, and a StringCollection is copied into a new
						// List<string>. Any other type leaves ChannelIDs unchanged.
						var data = formatter.Deserialize(stream);
						if (data is IList<string>)
						{
							ChannelIDs = (IList<string>)data;
						}
						else if (data is StringCollection)
						{
							ChannelIDs = new List<string>();

							foreach (string channelId in (StringCollection)data)
							{
								ChannelIDs.Add(channelId);
							}
						}
					}
					break;

				default:
					throw new EngineeringDataReadException(null, DataLayerMessagesResources.WrongNodeType);
			}

			NodeId = (string)formatter.Deserialize(stream);

			// child nodes
			var childNodes = (StringCollection)formatter.Deserialize(stream);
			// New lists replace the old ones, so reading into a reused instance drops its previous
			// IDs instead of appending to them.
			ChildNodes = new List<string>();
			foreach (string nodeId in childNodes)
			{
				ChildNodes.Add(nodeId);
			}

			// parent nodes
			var parentNodes = (StringCollection)formatter.Deserialize(stream);
			ParentNodes = new List<string>();
			foreach (string nodeId in parentNodes)
			{
				ParentNodes.Add(nodeId);
			}
		}
    }
}
