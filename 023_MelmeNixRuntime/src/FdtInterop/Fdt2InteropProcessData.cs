/*
 * Presents a 1.2.x DTM's channels as FDT2 process data. BeginGetProcessData queues a thread-pool
 * job that reads each channel's parameter XML for the requested protocol, converts it with the
 * channel schema transformer and collects the IO signal infos into a ProcessDataInfo.
 * EndGetProcessData blocks until that job completes. SetIOSignalInfo walks the channel ids parsed
 * from the parameter XML captured at construction. For process-value channels it sets the matching
 * signal's frame application tag and lock flag and writes each channel's XML back. Dispose only
 * drops the channel and transformer manager references.
 */
using System;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.IO;
using Fdt.Transformers;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using System.Threading;

namespace MelmeNix.Runtime.FdtInterop
{
    partial class Fdt2InteropProcessData: IProcessData, IDisposable
    {
        #region private members

        /// <summary>
        /// Cleared by Dispose. A later DoGetProcessData then fails inside its try, and its catch
        /// produces a null item list.
        /// </summary>
        IDtmChannel _dtmChannel;
        IFdtTransformerManager _fdtInteropManager;

        readonly Guid _systemTag;
        readonly DeviceTypeInfo _deviceTypeInfo;
        readonly string _dtmId;
        /// <summary>
        /// Holds the parameter XML as it was when this object was created; SetIOSignalInfo takes
        /// channel ids and specifiers from it.
        /// </summary>
        readonly string _dtmParameterXml;

        #endregion

        #region constructor

        public Fdt2InteropProcessData(IDtmChannel dtmChannel, 
            Guid systemTag, 
            IFdtTransformerManager fdtInteropManager, 
            DeviceTypeInfo deviceTypeInfo, 
            string dtmId, 
            string dtmParameterXml)
        {
            _systemTag = systemTag;
            _dtmChannel = dtmChannel;
            _fdtInteropManager = fdtInteropManager;
            _deviceTypeInfo = deviceTypeInfo;
            _dtmId = dtmId;
            _dtmParameterXml = dtmParameterXml;
        }

        #endregion

        #region IProcessData Members

        /// <summary>
        /// Raised by InvokeProcessDataChanged with the stored system tag as the first argument.
        /// </summary>
        public event ProcessDataChangedEventHandler ProcessDataChanged;

        public IAsyncResult BeginGetProcessData(Guid protocolId, AsyncCallback callback, object asyncState)
        {
            GetProcessDataAsyncResult ar = new GetProcessDataAsyncResult(protocolId, callback, asyncState);

            // The channel reads run on a thread-pool thread. The async result carries the protocol
            // id to that thread and brings the result back.
            ThreadPool.QueueUserWorkItem(DoGetProcessData, ar);

            return ar;
        }

        public ProcessDataInfo EndGetProcessData(IAsyncResult asyncResult)
        {
            // Only results created by BeginGetProcessData are accepted; anything else throws
            // FdtInvalidReferenceException.
            GetProcessDataAsyncResult ar = asyncResult as GetProcessDataAsyncResult;
            if (ar == null)
            {
                throw new FdtInvalidReferenceException();
            }

            // Blocks the caller until DoGetProcessData calls SetResult.
            ar.AsyncWaitHandle.WaitOne();

            return ar.Result;
        }

        public void SetIOSignalInfo(Guid protocolId, string id, string frameApplicationTag, bool isLocked)
        {
            FdtChannelParameterSchemaTransformer transformer = _fdtInteropManager.GetFdtChannelParameterSchemaTransformer(protocolId);

            // The "D" format gives the hyphenated GUID without braces, which is passed as the
            // protocol argument to the 1.2.x channel calls.
            string guid = protocolId.ToString("D");
            IFdtChannelCollection fdtChannelCollection = _dtmChannel.GetChannels();

            string[] ChannelSpecifiers;
            // channelIds and ChannelSpecifiers are parallel arrays: entry i of one belongs to
            // entry i of the other.
            string[] channelIds = XmlFunctions.GetChannelIdsFromParameterXml(_dtmParameterXml, out ChannelSpecifiers);

            for (int i = 0; i < channelIds.Length; i++)
            {
                var channelId = channelIds[i];
                var channel = GetFdtChannel(fdtChannelCollection, channelId);
                // Ids with no matching channel in the live collection are skipped.
                if (channel == null)
                {
                    continue;
                }
                var channelSpecifier = ChannelSpecifiers[i];

                var fdt12xChannel = channel as IFdtCommunication;

                // A channel that implements IFdtCommunication passes this check even when it is
                // not a process-value channel. Only process-value channels are rewritten below.
                if (fdt12xChannel == null && !XmlFunctions.IsChannelType(XmlFunctions.GetChannelTypes(channelSpecifier), ChannelTypes.ProcessValue))
                {
                    // A channel that is neither IFdtCommunication nor a process-value channel is
                    // released here because the loop keeps no reference to it.
                    ComObjectHelper.ReleaseComObject(channel);
                    continue;
                }

                // The channel type bits are parsed from the specifier; only the process-value bit
                // decides the rewrite.
                int channelTypes = XmlFunctions.GetChannelTypes(channelSpecifier);
                bool isProcessP = XmlFunctions.IsChannelType(channelTypes, ChannelTypes.ProcessValue);

                if (isProcessP)
                {
                    var channelParameterXml = channel.GetChannelParameters("FDT", guid);

                    IOSignalInfo ioSignalInfo;
                    CommunicationChannelItem communicationChannelItem;
                    transformer.CreateChannelInfoFromXml(channelParameterXml, out ioSignalInfo, out communicationChannelItem);
                    // Only the signal whose Id equals id is changed. Every other process-value
                    // channel is still converted back and written with its own values.
                    if (ioSignalInfo != null)
                    {
                        if (ioSignalInfo.Id == id)
                        {
                            ioSignalInfo.FrameApplicationTag = frameApplicationTag;
                            ioSignalInfo.IsLocked = isLocked;
                        }
                    }

                    // Rebuilt from the possibly null signal info, the communication item and the
                    // device type info given at construction.
                    string parameterXml = transformer.CreateChannelParameterXml(ioSignalInfo, communicationChannelItem, _deviceTypeInfo);

                    channel.SetChannelParameters("FDT", guid, parameterXml);
                }
            }
        }

        #endregion

        /// <summary>
        /// Runs on the thread pool. Each channel that converts to an IOSignalInfo adds one item;
        /// for example, three channels of which two yield signal info give a two-item list.
        /// </summary>
        private void DoGetProcessData(object state)
        {
            GetProcessDataAsyncResult ar = (GetProcessDataAsyncResult)state;
            ProcessDataInfo processDataInfo = new ProcessDataInfo();
            try
            {
                FdtChannelParameterSchemaTransformer transformer = _fdtInteropManager.GetFdtChannelParameterSchemaTransformer(ar.ProtocolId);

                string guid = ar.ProtocolId.ToString("D");
                var fdtChannelCollection = _dtmChannel.GetChannels();

                foreach(IFdtChannel channel in fdtChannelCollection)
                {    
                    var channelParameterXml = channel.GetChannelParameters("FDT", guid);

                    IOSignalInfo ChannelItem;
                    CommunicationChannelItem CommunicationChannelItem;
                    transformer.CreateChannelInfoFromXml(channelParameterXml, out ChannelItem, out CommunicationChannelItem);
                    if (ChannelItem != null)
                    {
                        if (null == processDataInfo.ProcessDataItems)
                        {
                            // The list is created together with its first item, so a run that
                            // finds no signal info leaves ProcessDataItems null rather than empty.
                            processDataInfo.ProcessDataItems = new FdtList<ProcessDataItem>(ChannelItem);
                        }
                        else
                        {
                            processDataInfo.ProcessDataItems.Add(ChannelItem);
                        }
                    }
                }
            }
            catch (Exception)
            {
                // A failure on any channel discards the items already gathered and returns a null
                // list instead of an exception.
                processDataInfo.ProcessDataItems = null;
            }

            // Reached after both success and a caught failure, so the waiting EndGetProcessData
            // call is released either way.
            ar.SetResult(processDataInfo);
        }

        void InvokeProcessDataChanged(Guid protocolid, FdtList<IdReference> changediosignalinfos)
        {
            var processdatachanged = ProcessDataChanged;

            if (processdatachanged != null)
            {
                processdatachanged(_systemTag, protocolid, changediosignalinfos);
            }
        }

        #region IDisposable Members

        /// <summary>
        /// Releases no COM channels and clears no event subscribers; it only drops the two
        /// references.
        /// </summary>
        public void Dispose()
        {
            _fdtInteropManager = null;
            _dtmChannel = null;
        }

        #endregion

        #region private classes

        /// <summary>
        /// Carries the requested protocol id into the worker and the ProcessDataInfo back out.
        /// </summary>
        class GetProcessDataAsyncResult : AsyncResult
        {
            public GetProcessDataAsyncResult(Guid protocolId, AsyncCallback callback, object asyncState)
                : base(callback, asyncState)
            {
                ProtocolId = protocolId;
            }

            public Guid ProtocolId { get; private set; }
            public ProcessDataInfo Result { get; private set; }
            public void SetResult(ProcessDataInfo processDataInfo)
            {
                Result = processDataInfo;
                // Result is assigned before completion is signalled, so a woken EndGetProcessData
                // reads the filled value.
                SetComplete();
            }
        }

        #endregion
    }
}
