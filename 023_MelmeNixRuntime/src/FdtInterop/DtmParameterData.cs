/*
 * Holds one DTM's parameter set and converts it to and from parameter XML through a
 * DtmParameterSchemaTransformer. CreateFromXml builds an instance by letting the transformer fill
 * its fields directly, and CreateXml hands the fields back to the transformer together with a GUI
 * label to produce XML.
 */
using System;
using System.Collections.Generic;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Transformers;

namespace MelmeNix.DtmInterop.Utilities
{
    internal class DtmParameterData
	{
		private bool _storageTransient;

		private DeviceTypeInfo _deviceTypeInfo;
		private ModificationInDtm _modificationInDtm;
		private ModificationInDevice? _modificationInDevice;
		private ProcessDataInfo _processDataInfo;
		private CommunicationChannelInfo _channelInfo;
		private NetworkDataInfo _networkDataInfo;
		private AddressInfo _addressInfo;
		private List<Guid> _activeProtocols;

		public DtmParameterData(IEnumerable<Guid> activeProtocols)
		{
			// Copies the given protocols so later changes to the source do not affect this
			// instance; a null argument makes the List constructor throw ArgumentNullException.
			_activeProtocols = new List<Guid>(activeProtocols);
		}

		/// <summary>
		/// Used by CreateFromXml, whose transformer call assigns the fields itself.
		/// </summary>
		private DtmParameterData()
		{ }

		public DeviceTypeInfo DeviceTypeInfo
		{
			get
			{
				return _deviceTypeInfo;
			}
			set
			{
				_deviceTypeInfo = value;
			}
		}

		public ModificationInDtm ModificationInDtm
		{
			get
			{
				return _modificationInDtm;
			}
			set
			{
				_modificationInDtm = value;
			}
		}

		public ModificationInDevice? ModificationInDevice
		{
			get
			{
				return _modificationInDevice;
			}
			set
			{
				_modificationInDevice = value;
			}
		}

		public ProcessDataInfo ProcessDataInfo
		{
			get
			{
				return _processDataInfo;
			}
			set
			{
				_processDataInfo = value;
			}
		}

		public CommunicationChannelInfo ChannelInfo
		{
			get
			{
				return _channelInfo;
			}
			set
			{
				_channelInfo = value;
			}
		}

		public NetworkDataInfo NetworkDataInfo
		{
			get
			{
				return _networkDataInfo;
			}
			set
			{
				_networkDataInfo = value;
			}
		}

		public AddressInfo AddressInfo
		{
			get
			{
				return _addressInfo;
			}
			set
			{
				_addressInfo = value;
			}
		}

		/// <summary>
		/// Returns the stored list itself, so callers can change the protocols held here.
		/// </summary>
		public List<Guid> ActiveProtocols
		{
			get
			{
				return _activeProtocols;
			}
		}

		public static DtmParameterData CreateFromXml(DtmParameterSchemaTransformer transformer, string parametersXml)
		{
			var dtmParameterData = new DtmParameterData();

			// The transformer assigns every out argument; network and address info are passed by
			// ref and hold their default values on this new instance. Process data and channel
			// info are not part of this call and remain unset.
			transformer.CreateDatatypesFromParameterXml(parametersXml,
				out dtmParameterData._deviceTypeInfo, out dtmParameterData._storageTransient,
				out dtmParameterData._modificationInDtm, out dtmParameterData._modificationInDevice,
				ref dtmParameterData._networkDataInfo, ref dtmParameterData._addressInfo,
				out dtmParameterData._activeProtocols);

			return dtmParameterData;
		}

		public string CreateXml(DtmParameterSchemaTransformer transformer, string systemGuiLabel)
		{
			// Fields that were never set, such as process data and channel info after
			// CreateFromXml, are passed at their default values.
			var xml = transformer.CreateParameterXml(
				_deviceTypeInfo, _modificationInDtm, _modificationInDevice, 
				_processDataInfo, _channelInfo, 
				_networkDataInfo, _addressInfo, 
				systemGuiLabel, _activeProtocols);

			return xml;
		}
	}
}
