/*
 * Rewrites engineering data saved by older releases, for DTMs, topology nodes and projects, into
 * the current data classes. Each public method first parses the bytes with the Version310 class
 * and, on any exception, retries with the Version300 class. If that retry also fails, the error is
 * wrapped in EngineeringDataReadException, whose inner exception is the Version300 error, because
 * the Version310 one is discarded. Every private converter follows the same order: deserialize
 * into the versioned old class, copy its fields onto a new current object, then return that
 * object's serialized bytes.
 */
using System;
using System.Linq;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime.Persistence.ProjectConversion
{
    /// <summary>
    /// This conversion is from 3.x version to the 3.7.
    /// </summary>
    /// <remarks>
    /// The classes are versioned, so this should work but it's kind of a hack.
    /// </remarks>
    class EngineeringDataConverterFrom3 : IEngineeringDataConverter
    {
        public byte[] ConvertDtmEngineeringData(byte[] dataV3)
        {
            try
            {
                try
                {
                    // Any exception from this attempt is swallowed so the older layout gets a
                    // chance, and nothing from it survives.
                    return ConvertV310DtmData( dataV3 );
                }
                catch (Exception) { /* eat */ }

                return ConvertV300DtmData( dataV3 );
            }
            catch (Exception e)
            {
                // Reached only when the Version300 parse or conversion also fails; the first
                // constructor argument is passed as null.
                throw new EngineeringDataReadException(null, "Parsing old FDT2 DTM engineering data failed, please see inner exception for more details.", e);
            }
        }

        public byte[] ConvertTopologyNodeEngineeringData(byte[] dataV3)
        {
            try
            {
                try
                {
                    return ConvertV310TopologyNodeData( dataV3 );
                }
                catch (Exception) {}

                // Runs only when the Version310 path threw.
                return ConvertV300TopologyNodeData( dataV3 );
            }
            catch (Exception e)
            {
                throw new EngineeringDataReadException(null, "Parsing old FDT2 topology node engineering data failed, please see inner exception for more details.", e);
            }
        }

        public byte[] ConvertProjectEngineeringData(byte[] dataV3)
        {
            try
            {
                try
                {
                    return ConvertV310ProjectData( dataV3 );
                }
                catch (Exception) {}

                return ConvertV300ProjectData( dataV3 );
            }
            catch (Exception exception)
            {
                throw new EngineeringDataReadException(null, "Parsing old FDT2 project engineering data failed, please see inner exception for more details.", exception);
            }
        }


        #region V310
        private byte[] ConvertV310DtmData(byte[] dataV3)
        {
            Version310.DtmEngineeringData oldData = new Version310.DtmEngineeringData();
            // Deserialize fills the instance in place, and an exception here is what sends the
            // caller on to the Version300 path.
            oldData.Deserialize( dataV3 );

            DtmEngineeringData data = new DtmEngineeringData();
            data.DtmId = oldData.DtmId;
            data.XmlParameterTag = oldData.XmlParameterTag;
            // The old DeviceBusAddress value is stored as BusAddressesFdt1, while DeviceTypeInfo
            // is mapped through Converter.Convert.
            data.BusAddressesFdt1 = oldData.DeviceBusAddress;
            data.DeviceTypeInfo = Converter.Convert( oldData.DeviceTypeInfo );

            return data.Serialize();
        }

        /// <summary>
        /// Uses the same field mapping as ConvertV310DtmData; only the class used for parsing
        /// differs.
        /// </summary>
        private byte[] ConvertV300DtmData(byte[] dataV3)
        {
            Version300.DtmEngineeringData oldData = new Version300.DtmEngineeringData();
            oldData.Deserialize( dataV3 );

            DtmEngineeringData data = new DtmEngineeringData();
            data.DtmId = oldData.DtmId;
            data.XmlParameterTag = oldData.XmlParameterTag;
            data.BusAddressesFdt1 = oldData.DeviceBusAddress;
            data.DeviceTypeInfo = Converter.Convert( oldData.DeviceTypeInfo );

            return data.Serialize();
        }

        private byte[] ConvertV310TopologyNodeData(byte[] dataV3)
        {
            Version310.TopologyNodeEngineeringData oldData = new Version310.TopologyNodeEngineeringData();
            oldData.Deserialize( dataV3 );

            TopologyNodeType nodeType = oldData.Type;

            TopologyNodeEngineeringData data;

            
            // Channel nodes get a fresh GUID-based node id, so converting the same bytes twice
            // gives two different ids. The old NodeId, say "Ch1", moves to ChannelId and
            // ChannelCaption.
            if (nodeType == TopologyNodeType.CommChannelNode)
            {
                data = new TopologyNodeEngineeringData(GuidConverter.GuidToString(Guid.NewGuid()))  //channel node ids will not be same but that is only useful for the new hierarchy which
                {
                    ChannelId = oldData.NodeId,                 //  the tools are not aware of anyway
                    ChannelCaption = oldData.NodeId
                };
            }
            else
            {
                // All other node kinds keep their old NodeId as the node id.
                data = new TopologyNodeEngineeringData(oldData.NodeId);
            }

            data.Type = nodeType;
            // Runs for every node kind. For a channel node it replaces the caption taken from
            // NodeId above with the stored ChannelCaption.
            data.ChannelCaption = oldData.ChannelCaption;

            // A null old list leaves the matching new list as the constructor built it.
            if (oldData.ChannelIDs != null)
            {
                foreach (string channelId in oldData.ChannelIDs)
                {
                    // Each channel id is also added as its label, so the ids and labels added here
                    // pair up by position; ["A","B"] yields labels ["A","B"].
                    data.ChannelIDs.Add(channelId);
                    data.ChannelLabels.Add(channelId);
                }
            }
            if (oldData.ChildNodes != null)
            {
                foreach (string childId in oldData.ChildNodes)
                {
                    data.ChildNodes.Add(childId);
                }
            }
            if (oldData.ParentNodes != null)
            {
                foreach (string parentId in oldData.ParentNodes)
                {
                    data.ParentNodes.Add(parentId);
                }
            }
            if (oldData.SupportedProtocols != null)
            {
                // Protocols are copied into a new array rather than shared with the old object.
                data.SupportedProtocols = oldData.SupportedProtocols.ToArray();
            }

            return data.Serialize();
        }

        /// <summary>
        /// Mirrors ConvertV310TopologyNodeData step for step, including the new GUID for channel
        /// nodes, but parses with the Version300 class.
        /// </summary>
        private byte[] ConvertV300TopologyNodeData(byte[] dataV3)
        {
            Version300.TopologyNodeEngineeringData oldData = new Version300.TopologyNodeEngineeringData();
            oldData.Deserialize( dataV3 );

            TopologyNodeType nodeType = oldData.Type;

            TopologyNodeEngineeringData data;


            if (nodeType == TopologyNodeType.CommChannelNode)
            {
                data = new TopologyNodeEngineeringData(GuidConverter.GuidToString(Guid.NewGuid()))  //channel node ids will not be same but that is only useful for the new hierarchy which
                {
                    ChannelId = oldData.NodeId,          //  the tools are not aware of anyway
                    ChannelCaption = oldData.NodeId
                };
            }
            else
            {
                data = new TopologyNodeEngineeringData(oldData.NodeId);
            }

            data.Type = nodeType;
            data.ChannelCaption = oldData.ChannelCaption;

            if (oldData.ChannelIDs != null)
            {
                foreach (string channelId in oldData.ChannelIDs)
                {
                    data.ChannelIDs.Add(channelId);
                    data.ChannelLabels.Add(channelId);
                }
            }
            if (oldData.ChildNodes != null)
            {
                foreach (string childId in oldData.ChildNodes)
                {
                    data.ChildNodes.Add(childId);
                }
            }
            if (oldData.ParentNodes != null)
            {
                foreach (string parentId in oldData.ParentNodes)
                {
                    data.ParentNodes.Add(parentId);
                }
            }
            if (oldData.SupportedProtocols != null)
            {
                data.SupportedProtocols = oldData.SupportedProtocols.ToArray();
            }

            return data.Serialize();
        }

        private byte[] ConvertV310ProjectData(byte[] dataV3)
        {
            Version310.ProjectEngineeringData oldData = new Version310.ProjectEngineeringData();
            oldData.Deserialize( dataV3 );

            ProjectEngineeringData data = new ProjectEngineeringData();
            // Icons and root nodes are handed to SetData as read, with no per-item conversion
            // here.
            data.SetData( oldData.DeviceIcons, oldData.RootNodes );

            return data.Serialize();
        }

        /// <summary>
        /// Identical to the Version310 project path except for the parsing class.
        /// </summary>
        private byte[] ConvertV300ProjectData(byte[] dataV3)
        {
            Version300.ProjectEngineeringData oldData = new Version300.ProjectEngineeringData();
            oldData.Deserialize( dataV3 );

            ProjectEngineeringData data = new ProjectEngineeringData();
            data.SetData( oldData.DeviceIcons, oldData.RootNodes );

            return data.Serialize();
        }

        #endregion
    }
}
