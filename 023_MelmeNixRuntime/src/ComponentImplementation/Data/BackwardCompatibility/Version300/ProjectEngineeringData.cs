using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Collections.Specialized;
using System.Linq;
using System.Runtime.Serialization;

using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;


namespace MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.Version300
{
    internal sealed class ProjectEngineeringData : EngineeringDataBase
    {
        public ProjectEngineeringData()
        {
			RootNodes = new List<string>();
			DeviceIcons = new SortedList();
        }

		public SortedList DeviceIcons { get; private set; }

		public IList<string> RootNodes { get; private set; }


		protected override void Serialize(IFormatter formatter, Stream stream)
		{
			// Always write the explicit, latest version whch we wan to make sure is persisted. 
			formatter.Serialize(stream, 2);										// version

			// serialize chunk for device icon data - the chunk version must be in "graph 
			// isomorphic format" (this is needed for proper identification of object instances
			// in the graph
			{
				const int icondataVersion = 1;
				formatter.Serialize(stream, icondataVersion);
				formatter.Serialize(stream, DeviceIcons);					// serialize SortedList 
			}

			// serialize chunk for topology data
			const int topologyDataVersion = 1;
			formatter.Serialize(stream, topologyDataVersion);				// chunk version

			var rootNodes = new StringCollection();
			rootNodes.AddRange(RootNodes.ToArray());
			formatter.Serialize(stream, rootNodes);							// serialize root nodes
		}

		protected override void Deserialize(IFormatter formatter, Stream stream)
		{
			var version = (int)formatter.Deserialize(stream);
			if (version > 2)
			{
				string message = string.Format(System.Globalization.CultureInfo.InvariantCulture, DataLayerMessagesResources.WrongProjectEngineeringVersion, 2, version);
				throw new EngineeringDataReadException(null, message);
			}

			// deserialize chunk for device icon data
			if (version >= 2)
			{
				version = (int)formatter.Deserialize(stream);				// deserialize chunk version
				if (version != 1)
				{
					string message = string.Format(System.Globalization.CultureInfo.InvariantCulture, DataLayerMessagesResources.WrongDTMEngineeringVersion, 1, version);
					throw new EngineeringDataReadException(null, message);
				}
				var oldSurrogateSelector = formatter.SurrogateSelector;
				DeviceIcons = (SortedList)formatter.Deserialize(stream);        // deserialize SortedList
				formatter.SurrogateSelector = oldSurrogateSelector;
			}

			version = (int)formatter.Deserialize(stream);					// chunk version
			if (version != 1)
			{
				string message = string.Format(System.Globalization.CultureInfo.InvariantCulture, DataLayerMessagesResources.WrongTopologyVersion, 1, version);
				throw new EngineeringDataReadException(null, message);
			}

			var rootNodesData = (StringCollection)formatter.Deserialize(stream);  // root nodes

			RootNodes = new List<string>();
			foreach (string nodeId in rootNodesData)
			{
				RootNodes.Add(nodeId);
			}
		}
    }
}
