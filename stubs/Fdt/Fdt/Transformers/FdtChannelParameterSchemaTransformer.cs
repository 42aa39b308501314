// Stand-in for the FDT 2 common components (Fdt.Transformers): the protocol transformer between a channel's FDT 1.2
// parameter document and its FDT 2 data types (signal, channel item). Protocol-neutral: data contract XML
// (TransformerXml).
using System;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.IO;

namespace Fdt.Transformers
{
    public class FdtChannelParameterSchemaTransformer
    {
        private const string Root = "ChannelParameters";

        public virtual string CreateChannelParameterXml(IOSignalInfo signalInfo, CommunicationChannelItem channelItem, DeviceTypeInfo deviceTypeInfo)
        {
            return TransformerXml.Write(Root, signalInfo, channelItem, deviceTypeInfo);
        }

        public virtual void CreateChannelInfoFromXml(string channelParameterXml, out IOSignalInfo signalInfo, out CommunicationChannelItem channelItem)
        {
            signalInfo = TransformerXml.Read<IOSignalInfo>(channelParameterXml);
            channelItem = TransformerXml.Read<CommunicationChannelItem>(channelParameterXml);
        }
    }
}
