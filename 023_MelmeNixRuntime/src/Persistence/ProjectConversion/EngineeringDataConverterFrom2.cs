/*
 * Converts engineering data of DTMs, topology nodes and projects from an older byte format into
 * the current serialized form. Each public method delegates to a private converter and rewraps any
 * exception as EngineeringDataReadException, keeping the original as inner exception. Each
 * converter deserializes an old-format object, copies its fields into the current data class and
 * serializes that back to bytes. Project data is read with the Version300 class, while DTM and
 * node data use the Version2x classes.
 */
using System;
using System.Linq;
using MelmeNix.Runtime.Data;

namespace MelmeNix.Runtime.Persistence.ProjectConversion
{
    internal class EngineeringDataConverterFrom2 : IEngineeringDataConverter
    {
        public byte[] ConvertDtmEngineeringData(byte[] dataV2)
        {
            try
            {
                return ConvertDtmData(dataV2);
            }
            catch (Exception ex)
            {
                throw new Exceptions.EngineeringDataReadException(null, "Parsing old FDT1 DTM engineering data failed, please see inner exception for more details.", ex);
            }
        }

        public byte[] ConvertTopologyNodeEngineeringData(byte[] dataV2)
        {
            try
            {
                return ConvertTopologyNodeData(dataV2);
            }
            catch (Exception ex)
            {
                throw new Exceptions.EngineeringDataReadException(null, "Parsing old FDT1 topology node engineering data failed, please see inner exception for more details.", ex);
            }
        }

        public byte[] ConvertProjectEngineeringData(byte[] dataV2)
        {
            try
            {
                return ConvertProjectData(dataV2);
            }
            catch (Exception ex)
            {
                throw new Exceptions.EngineeringDataReadException(null, "Parsing old FDT1 project engineering data failed, please see inner exception for more details.", ex);
            }
        }

        private byte[] ConvertDtmData(byte[] dataV2)
        {
            Version2x.DtmEngineeringData data = new Version2x.DtmEngineeringData();
            data.Deserialize(dataV2);
            // The old DTM type, ProgID, XML info and supported FDT version are folded into a
            // single FDT1.2x type-info provider for the new data.
            var typeInfoProvider = new Fdt12xTypeInfoProvider(data.DtmType, data.ProgId, data.FdtDtmXmlInfo, data.SupportedFdtVersion);
            MelmeNix.Runtime.Data.DtmEngineeringData result = new MelmeNix.Runtime.Data.DtmEngineeringData
                                                                         {
                                                                             DtmId = data.DtmId,
                                                                             XmlParameterTag = data.XmlParameterTag,
                                                                             BusAddressesFdt1 = data.DeviceBusAddress,
                                                                             DeviceTypeInfo = typeInfoProvider,
                                                                         };
            return result.Serialize();
        }

        private byte[] ConvertTopologyNodeData(byte[] dataV2)
        {
            Version2x.TopologyNodeEngineeringData data = new Version2x.TopologyNodeEngineeringData();
            data.Deserialize(dataV2);
            TopologyNodeType type = data.NodeType;
            MelmeNix.Runtime.Data.TopologyNodeEngineeringData result;
            // Channel nodes get a freshly generated GUID string as their ID, so converting the
            // same bytes twice yields different IDs; the old node ID becomes the channel ID.
            if (type == TopologyNodeType.CommChannelNode)
            {
                result = new MelmeNix.Runtime.Data.TopologyNodeEngineeringData(ComponentImplementation.Utilities.GuidConverter.GuidToString(Guid.NewGuid()))
                                                 {
                                                     // The caption set here is replaced a few steps later
                                                     // by the stored channel caption.
                                                     ChannelId = data.NodeId,
                                                     ChannelCaption = data.NodeId
                                                 };
            }
            else
            {
                // Every other node type keeps its old node ID.
                result = new MelmeNix.Runtime.Data.TopologyNodeEngineeringData(data.NodeId);
            }
            result.Type = type;
            result.ChannelCaption = data.ChannelCaption;
            // Null collections in the old data are skipped, leaving the new object's own
            // collections as they are.
            if (data.ChannelIDs != null)
            {
                foreach (var ID in data.ChannelIDs)
                {
                    result.ChannelIDs.Add(ID);
                    // Each old channel ID is also used as its label, so both lists keep the same
                    // length and order.
                    result.ChannelLabels.Add(ID);
                }
            }
            if (data.ChildNodes != null)
            {
                foreach (var childNode in data.ChildNodes)
                {
                    result.ChildNodes.Add(childNode);
                }
            }
            if(data.ParentNodes != null)
            {
                foreach (var parentNode in data.ParentNodes)
                {
                    result.ParentNodes.Add(parentNode);
                }
            }
            if (data.SupportedProtocols != null)
            {
                // Each old protocol entry is transformed with bus category Any; when the old list
                // is null, SupportedProtocols is left unset.
                var protocols = data.SupportedProtocols.Select(supportedProtocol => supportedProtocol.Transform(Fdt.BusCategory.CategoryType.Any));
                result.SupportedProtocols = protocols.ToArray();
            }
            return result.Serialize();
        }

        private static byte[] ConvertProjectData(byte[] dataV2)
        {
            Version300.ProjectEngineeringData data = new Version300.ProjectEngineeringData();
            data.Deserialize(dataV2);
            MelmeNix.Runtime.Data.ProjectEngineeringData result = new MelmeNix.Runtime.Data.ProjectEngineeringData();
            // Only device icons and root nodes carry over to the new project data.
            result.SetData(data.DeviceIcons, data.RootNodes);
            return result.Serialize();
        }
    }
}
