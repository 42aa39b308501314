/*
 * Presents one FDT 2 IO signal as an FDT 1 channel. The path joins the system tag and signal id.
 * Reading parameters builds basic channel XML and tries a protocol-specific transformer, falling
 * back to the basic XML on any problem. Writing parameters only accepts the protocol this channel
 * was built with, parses the XML back through the same transformer and pushes id, frame tag and
 * lock state into the process data.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using System;
    using Data;
    using Fdt.Dtm;
    using Fdt.Dtm.Channels;
    using Fdt.Dtm.IO;
    using Fdt.Transformers;
    using Ralronex.Fdt100;

    /// <summary>
    /// A FDT 1.2 - FDT 2.0 proxy object that represents an IO item in a process data package.
    /// </summary>
    internal class Fdt1InteropProcessChannel : BaseAspects, IFdtChannel
    {
        /// <summary>
        /// All dependencies are passed in once and never replaced; _protocolId is the only protocol
        /// SetChannelParameters accepts.
        /// </summary>
        private readonly IFdtInteropManager _fdtInteropManager;
        private readonly Guid _systemTag;
        private readonly DeviceTypeInfo _deviceTypeInfo;
        private readonly Guid _protocolId;

        private readonly IProcessData _fdt2ProcessData;
        private readonly IOSignalInfo _ioSignalInfo;

        public Fdt1InteropProcessChannel(
            BaseAspects baseAspects,
            IFdtInteropManager fdtInteropManager,
            Guid systemTag,
            DeviceTypeInfo deviceTypeInfo,
            Guid protocolId,
            IProcessData fdt2ProcessData,
            IOSignalInfo ioSignalInfo)
            : base(baseAspects)
        {
            _fdtInteropManager = fdtInteropManager;
            _systemTag = systemTag;
            _deviceTypeInfo = deviceTypeInfo;
            _protocolId = protocolId;
            _fdt2ProcessData = fdt2ProcessData;
            _ioSignalInfo = ioSignalInfo;
        }

        public string Id
        {
            get { return _ioSignalInfo.Id; }
        }

        /// <summary>
        /// The system tag uses the "D" format, giving a hyphenated 36-character GUID with no
        /// braces, then "/" and the signal id, e.g. "…-…/Signal1".
        /// </summary>
        string IFdtChannel.GetChannelPath()
        {
            return _systemTag.ToString("D") + "/" + _ioSignalInfo.Id;
        }

        string IFdtChannel.GetChannelParameters(string parameterPath, string protocolId)
        {
            string resultXml = "<?xml version=\"1.0\"?><FDT xmlns=\"x-schema:FDTBasicChannelParameterSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\"><FDTChannelType><fdt:VersionInformation name=\"{0}\" /></FDTChannelType><FDTBasicChannel fdt:tag=\"{1}\" fdt:id=\"{2}\" /></FDT>";
            // The cast requires the signal info to be a ProcessDataItem, and it runs before the
            // try block.
            resultXml = string.Format(resultXml, _ioSignalInfo.Name, ((ProcessDataItem)_ioSignalInfo).Label, _ioSignalInfo.Id);

            // A malformed protocolId makes new Guid throw inside the try, so the caller still gets
            // the basic XML.
            try
            {
                // get a specific schema transformer for the requested protocol
                var transformer = _fdtInteropManager.GetFdtChannelParameterSchemaTransformer(new Guid(protocolId));
                if (transformer == null)
                {
                    return resultXml;
                }

                var channelXml = transformer.CreateChannelParameterXml(_ioSignalInfo, null, _deviceTypeInfo);

                return TransformerXmlHelper.ProcessXml(channelXml);
            }
            catch
            {
                // no transformer found for protocol id or other error... just return the basic signal info
                return resultXml;
            }
        }

        bool IFdtChannel.SetChannelParameters(string parameterPath, string protocolId, string xmlDocument)
        {
            // Parsing is outside the try, so a malformed protocolId raises FormatException to the
            // caller rather than returning false.
            var protocol = new Guid(protocolId);
            if (protocol != _protocolId)
            {
                return false; // changing the protocol is not supported
            }

            try
            {
                var transformer = _fdtInteropManager.GetFdtChannelParameterSchemaTransformer(_protocolId);

                IOSignalInfo signalInfo;
                CommunicationChannelItem channelInfo;
                transformer.CreateChannelInfoFromXml(xmlDocument, out signalInfo, out channelInfo);

                // A null signal info writes nothing yet still returns true; channelInfo is not
                // used.
                if (signalInfo != null)
                {
                    _fdt2ProcessData.SetIOSignalInfo(_protocolId, signalInfo.Id, signalInfo.FrameApplicationTag, signalInfo.IsLocked);
                }
            }
            catch
            {
                return false;
            }

            return true;
        }
    }
}
