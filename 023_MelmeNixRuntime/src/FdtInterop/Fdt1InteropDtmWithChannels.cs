/*
 * Extends the FDT1 DTM wrapper with channel enumeration: GetChannels resolves the active protocol
 * for the current caller system tag, reads the DTM's process data for that protocol, flattens any
 * nested groups into a single list of IO signals and wraps each signal in its own process channel.
 * The caller system tag must be set beforehand, because the protocol lookup depends on it.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using System;
    using System.Collections.Generic;

    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.IO;
    using Fdt.Dtm.Network;
    using Fdt.Dtm.XmlParameterStructure;
    using Fdt.Transformers;



    using Ralronex.Fdt100;

    using FdtConstants = Ralronex.Fdt100.FdtConstants;

    using MelmeNix.Runtime.Fdt2Runtime.Project;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.Runtime.XmlParameterHandling;

    /// <summary>
    /// Implements the Ralronex.Fdt100.IDtm and Ralronex.Fdt100.IDtmParameter and Ralronex.Fdt100.IDtmChannel interfaces of a DTM
    /// </summary>
    [CLSCompliant(false)]
    internal class Fdt1InteropDtmWithChannels : Fdt1InteropDtm, IDtmChannel
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt1InteropDtmWithChannels"/> class.
        /// </summary>
        /// <param name="baseAspects">The container's base aspects</param>
        /// <param name="fdt2DtmContainer">The fdt2 DTM container</param>
        /// <param name="fdtInteropManager">The fdt interop manager.</param>
        /// <param name="channelProtocolIds">The supported communication protocols</param>
        public Fdt1InteropDtmWithChannels(BaseAspects baseAspects, Fdt2DtmContainer fdt2DtmContainer, IFdtInteropManager fdtInteropManager, IEnumerable<Guid> channelProtocolIds)
            : base(baseAspects, fdt2DtmContainer, fdtInteropManager)
        {
        }

        #region implementation of IDtmChannel

        /// <summary>
        /// Gets the channels available in the device.
        /// </summary>
        /// <returns>Interface to enumerator over channels</returns>
        IFdtChannelCollection IDtmChannel.GetChannels()
        {
            var processData = _fdt2DtmContainer.Dtm.ProcessData;            
            var channels = new List<IFdtChannel>();

            Guid activeProtocolId;
            DtmParameterSchemaTransformer schemaTransformer;
            try
            {
                // The protocol is looked up from the DTM id and the caller tag. As in
                // GetParameters, a failed lookup is logged and rethrown as FdtInteropException.
                activeProtocolId = _interopManager.GetProtocol(_fdt2DtmContainer.DtmId, _callerSystemTag);
                schemaTransformer = _interopManager.GetDtmParameterSchemaTransformer(activeProtocolId);
            }
            catch (Exception ex)
            {
                var message = MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm003 + System.Environment.NewLine + ex;
                this.LogEvent(LogEventTypeEnum.error, message);
                throw new MelmeNix.Runtime.Exceptions.FdtInteropException(this, MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm003, ex);
            }

            // A missing transformer for the protocol is treated as a failure just like a failed
            // lookup.
            if (schemaTransformer == null)
            {
                this.LogEvent(LogEventTypeEnum.error, MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm003);
                throw new MelmeNix.Runtime.Exceptions.FdtInteropException(this, MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm003);
            }

            // Begin and End are called back to back with no callback or state, so the call blocks
            // until the process data for the active protocol is returned.
            IAsyncResult asyncProcess = processData.BeginGetProcessData(activeProtocolId, null, null);
            ProcessDataInfo processDataInfo = processData.EndGetProcessData(asyncProcess);
            var signalInfoList = new List<IOSignalInfo>();
            // Groups are walked depth first in item order; for example, group A holding s1, then
            // group B holding s2, then signal s3 gives the list s1, s2, s3.
            GetFlatIOSignalInfoList(processDataInfo.ProcessDataItems, signalInfoList);

            foreach (IOSignalInfo ioSignalInfo in signalInfoList)
            {
                // Each channel gets the container's own system tag rather than the caller's, plus
                // the protocol and the shared process data object.
                var typeInfoProvider = (Fdt2TypeInfoProvider)_fdt2DtmContainer.DtmDeviceTypeInfo;
                var deviceTypeInfoFdt1 = (Fdt.Dtm.DeviceTypeInfo)typeInfoProvider.Fdt2TypeInfo;
                var processChannel = new Fdt1InteropProcessChannel(this, _interopManager, _fdt2DtmContainer.SystemTag, deviceTypeInfoFdt1, activeProtocolId, processData, ioSignalInfo);
                channels.Add(processChannel);
            }

            // Channels keep the flattened signal order, and the collection is empty when the
            // process data holds no signals.
            return new Fdt1InteropChannelCollection(channels);
        }

        /// <summary>
        /// Gets a flat list of available process data info
        /// </summary>
        /// <param name="processDataItems">Process data item list (groups and signal infos)</param>
        /// <param name="ioSignalInfos">List of FDT2 IO signal infos</param>
        private static void GetFlatIOSignalInfoList(IEnumerable<ProcessDataItem> processDataItems, List<IOSignalInfo> ioSignalInfos)
        {
            // A null item list adds nothing, whether it is the top-level list or the contents of a
            // group.
            if (processDataItems == null)
            {
                return;
            }

            foreach (var item in processDataItems)
            {
                // Items that are neither signals nor groups are skipped.
                if (item is IOSignalInfo)
                {
                    var ioSignalInfo = (IOSignalInfo)item;
                    ioSignalInfos.Add(ioSignalInfo);
                }
                else if (item is ProcessDataGroup)
                {
                    var processDataGroup = (ProcessDataGroup)item;
                    // Recursion appends to the same list, so signals from nested groups appear
                    // where their group sits in the parent.
                    GetFlatIOSignalInfoList(processDataGroup.ProcessDataItems, ioSignalInfos);
                }
            }
        }

        #endregion
    }
}
