/*
 * Adds channel enumeration to the interop DTM. The process data of InteropProtocol is read, its
 * I/O signals are collected from nested groups, and each signal is wrapped as an
 * InteropProcessChannelFdt1 in a channel collection.
 */
using System.Collections.Generic;
using Fdt.Dtm.IO;
using Ralronex.Fdt100;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmInterop.Fdt1From2
{
	internal class InteropDtmFdt1WithChannels : InteropDtmFdt1, IDtmChannel
	{
		public InteropDtmFdt1WithChannels(IBaseAspects baseAspects, IDtmInteropInfoProviderFdt1 interopInfoProvider)
			: base(baseAspects, interopInfoProvider)
		{
		}

		IFdtChannelCollection IDtmChannel.GetChannels()
		{
			IProcessData processData = _dtmProxy.ProcessData;
			List<IFdtChannel> channels = new List<IFdtChannel>();
			// A missing schema transformer is fatal, matching GetParameters, even though the
			// transformer itself is not used afterwards.
			if (GetDtmParameterSchemaTransformer() == null)
			{
				LogEvent(LogEventTypeEnum.Fatal, FdtInteropResources.Fdt1InteropDtm003);
				throw new FdtInteropException(this, FdtInteropResources.Fdt1InteropDtm003);
			}

			System.Guid protocolId = InteropProtocol.ProtocolId;
			System.IAsyncResult result = processData.BeginGetProcessData(protocolId, null, null);
			// Blocks until the proxy delivers the process data; its exceptions are not caught
			// here.
			ProcessDataInfo m_IODataInfo = processData.EndGetProcessData(result);
			List<IOSignalInfo> iOSignals = new List<IOSignalInfo>();
			AddOSignalItems(m_IODataInfo.ProcessDataItems, iOSignals);

			Fdt.Dtm.DeviceTypeInfo typeInfo = _interopInfoProvider.DeviceTypeInfo;
			foreach (IOSignalInfo ioSignalInfo in iOSignals)
			{
				InteropProcessChannelFdt1 channel = new InteropProcessChannelFdt1(this, _dtmProxy.DtmSystemTag, typeInfo, protocolId, processData, ioSignalInfo);
				channels.Add(channel);
			}

			return new InteropChannelCollectionFdt1(channels);
		}

		/// <summary>
		/// Walks groups depth-first, so signals keep their document order. Items that are neither
		/// signals nor groups are skipped, and a null list adds nothing.
		/// </summary>
		private static void AddOSignalItems(IEnumerable<ProcessDataItem> items, List<IOSignalInfo> oSignalItems)
		{
			if (items == null)
			{
				return;
			}

			foreach (ProcessDataItem item in items)
			{
				if (item is IOSignalInfo signalInfo)
				{
					oSignalItems.Add(signalInfo);
				}
				else if (item is ProcessDataGroup)
				{
					AddOSignalItems(((ProcessDataGroup)item).ProcessDataItems, oSignalItems);
				}
			}
		}
	}
}
