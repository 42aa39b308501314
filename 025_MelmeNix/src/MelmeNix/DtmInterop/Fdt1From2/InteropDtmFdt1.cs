/*
 * Presents a DTM reached through an FDT 2 proxy to FDT 1 callers. The constructor works out which
 * bus protocols both sides can use, and the first of them (InteropProtocol) drives every schema,
 * process-data and network-data lookup. GetParameters collects device type, modification state,
 * channel, process, network and address data into parameter XML through that protocol's schema
 * transformer; if a step fails, it returns a smaller default XML instead. SetParameters parses
 * such XML and writes active protocols, address info and changed network items back into the
 * proxy. Every bool-returning IDtm method returns false, and the single-instance Read and Write
 * calls throw.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Network;
using Fdt.Transformers;
using Ralronex.Fdt100;
using MelmeNix.DtmInterop.Utilities;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities.Fdt2;
using ChannelInfoFdt2 = Fdt.Dtm.Channels.CommunicationChannelInfo;
using DeviceTypeInfoFdt2 = Fdt.Dtm.DeviceTypeInfo;
using DtmInfoFdt2 = Fdt.Dtm.DtmInfo;
using NetworkInfoFdt2 = Fdt.Dtm.Network.NetworkDataInfo;
using IDtm = Ralronex.Fdt100.IDtm;
using IDtmInformation = Ralronex.Fdt100.IDtmInformation;

namespace MelmeNix.DtmInterop.Fdt1From2
{
	internal class InteropDtmFdt1 : BaseAspectsInterop12, IDtm, IDtmInformation, IDtmParameter, IDtmSingleInstanceDataAccess, IDtmInteropFdt2To1
	{
		/// <summary>
		/// HRESULT that Read and Write pass to Marshal.ThrowExceptionForHR, so callers receive a
		/// COMException instead of a result.
		/// </summary>
		private const int E_FAIL = unchecked((int)0x80004005);

		protected readonly IDtmInteropInfoProviderFdt1 _interopInfoProvider;
		protected readonly Fdt.Frame.IDtmProxy _dtmProxy;
		private readonly IFdtTransformerManager _transformerManager;

		/// <summary>
		/// Network data info per protocol id. GetParameters always refreshes an entry, while
		/// SetParameters compares incoming items against the stored entry, fetching it only when
		/// absent.
		/// </summary>
		private readonly Dictionary<Guid, NetworkInfoFdt2> _networkInfoCache = new Dictionary<Guid, NetworkInfoFdt2>();

		private readonly IReadOnlyCollection<BusProtocol> _interopProtocols;
		/// <summary>
		/// Must be assigned before _interopProtocols, because GetInteroperableProtocol reads it to
		/// decide which HART variant to drop; any later and it would still hold false there.
		/// </summary>
		private readonly bool _hasActiveAndRequiredProtocols;

		public InteropDtmFdt1(IBaseAspects baseAspects, IDtmInteropInfoProviderFdt1 interopInfoProvider)
			: base(baseAspects)
		{
			_interopInfoProvider = interopInfoProvider;
			// The provider must also implement IDtmActiveProtocolsService, otherwise this cast
			// throws and the object is never constructed.
			_hasActiveAndRequiredProtocols = ((IDtmActiveProtocolsService)_interopInfoProvider).ActiveProtocols.Any() && _interopInfoProvider.RequiredProtocols.Any();
			_dtmProxy = interopInfoProvider.DtmProxy;
			// Needed before the next line, since GetInteroperableProtocol filters by the
			// transformer manager's SupportedProtocols.
			_transformerManager = base.IocContainer.Resolve<IFdtTransformerManager>(true);
			_interopProtocols = GetInteroperableProtocol(_dtmProxy.DtmSystemTag, _interopInfoProvider.OwnerSystemTag);
		}


		/// <summary>
		/// First() throws when no interoperable protocol was matched, so parameter, channel and
		/// transformer calls all need at least one match.
		/// </summary>
		protected BusProtocol InteropProtocol => _interopProtocols.First();

		bool IDtm.Environment(string systemTag, IFdtContainer container)
		{
			return false;
		}

		bool IDtm.InitNew(string deviceType)
		{
			return false;
		}

		bool IDtm.Config(string userInfo)
		{
			return false;
		}

		bool IDtm.SetCommunication(IFdtCommunication communication)
		{
			return false;
		}

		bool IDtm.PrepareToRelease()
		{
			return false;
		}

		bool IDtm.PrepareToReleaseCommunication()
		{
			return false;
		}

		bool IDtm.ReleaseCommunication()
		{
			return false;
		}

		bool IDtm.PrepareToDelete()
		{
			return false;
		}

		bool IDtm.SetLanguage(int languageId)
		{
			return false;
		}

		string IDtm.GetFunctions(string _)
		{
			return StringLookup.aw(300162856);
		}

		bool IDtm.InvokeFunctionRequest(string invokeId, string functionCall)
		{
			return false;
		}

		bool IDtm.PrivateDialogEnabled(bool enabled)
		{
			return false;
		}

		/// <summary>
		/// Combines a clone of the catalog's FDT 2 DTM info with the provider's device type into
		/// FDT 1 information XML.
		/// </summary>
		string IDtmInformation.GetInformation()
		{
			DtmInfoFdt2 dtmInfo = GetFdt2DtmInfo();
			DeviceTypeInfoFdt2 type = _interopInfoProvider.DeviceTypeInfo;
			return DtmInfoTransformer.CreateDtmInfoXml(dtmInfo, type);
		}

		string IDtmParameter.GetParameters(string _)
		{
			DtmParameterSchemaTransformer transformer = GetDtmParameterSchemaTransformer();
			// GetDtmParameterSchemaTransformer turns its own exceptions into FdtInteropException
			// but can still return null, which is treated as fatal here.
			if (transformer == null)
			{
				LogEvent(LogEventTypeEnum.Fatal, FdtInteropResources.Fdt1InteropDtm003);
				throw new FdtInteropException(this, FdtInteropResources.Fdt1InteropDtm003);
			}

			DeviceTypeInfoFdt2 type = (DeviceTypeInfoFdt2)_dtmProxy.DtmType;
			type = (DeviceTypeInfoFdt2)type.Clone();
			// Drops FDT classifications; if nothing is left, Other is added so the list is never
			// empty. For example, [FDT] becomes [Other], while [FDT, X] becomes [X].
			List<DeviceClassification> classifications = type.DeviceClassifications.Where(classification => classification.Id == DeviceClassification.ClassificationId.FDT).ToList();
			if (classifications.Any())
			{
				foreach (DeviceClassification classification in classifications)
				{
					type.DeviceClassifications.Remove(classification);
				}
			}

			if (type.DeviceClassifications.Count == 0)
			{
				type.DeviceClassifications.Add(new DeviceClassification(DeviceClassification.ClassificationId.Other));
			}

			Fdt.Dtm.DataAccess.ModificationInDtm modificationInDtm;
			// Without instance data, the state falls back to EvaluationDone; this value also feeds
			// the default XML built in the catch block below.
			if (_dtmProxy.InstanceData != null)
			{
				modificationInDtm = _dtmProxy.InstanceData.ModifiedInDtm;
			}
			else
			{
				LogEvent(LogEventTypeEnum.Fatal, FdtInteropResources.Fdt1InteropDtm001);
				modificationInDtm = Fdt.Dtm.DataAccess.ModificationInDtm.EvaluationDone;
			}
			// May be switched to HART FSK below, which changes the protocol used for the process
			// data and network queries that follow.
			Guid protocolId = InteropProtocol.ProtocolId;
			DtmParameterData data = new DtmParameterData(new[] { protocolId })
			{
				DeviceTypeInfo = type,
				ModificationInDtm = modificationInDtm
			};
			// Bridges HART basic and FSK. When active and required protocols exist and
			// InteropProtocol is HART basic, and the analog categories list FSK but not basic, an
			// analog basic category is added and data is queried with the FSK id. Otherwise, when
			// InteropProtocol is FSK and the digital categories list FSK but not basic, only a
			// digital basic category is added. The added category lands in type, so the fallback
			// XML sees it too.
			if (BaseAspects.HartBasicAndFskInteroperabilityEnabled)
			{
				FdtList<BusCategory> categories = data.DeviceTypeInfo?.BusCategories;
				if (categories != null)
				{
					if (_hasActiveAndRequiredProtocols)
					{
						List<BusCategory> fskCategories = categories.Where(category => category.CommunicationType == BusCategory.CategoryType.Analog).ToList();
						if (HartOperations.IsHartBasic(InteropProtocol))
						{
							if (!fskCategories.Any(category => HartOperations.IsHartBasic(category.ProtocolId)))
							{
								if (fskCategories.Any(category => HartOperations.IsHartFsk(category.ProtocolId)))
								{
									categories.Add(new BusCategory(HartOperations.HartBasic, HartOperations.HartBasicName, BusCategory.CategoryType.Analog));
									protocolId = HartOperations.HartFsk;
								}
							}
						}
					}
					else
					{
						List<BusCategory> fskCategories = categories.Where(category => category.CommunicationType == BusCategory.CategoryType.Digital).ToList();
						if (HartOperations.IsHartFsk(InteropProtocol))
						{
							if (!fskCategories.Any(category => HartOperations.IsHartBasic(category.ProtocolId)))
							{
								if (fskCategories.Any(category => HartOperations.IsHartFsk(category.ProtocolId)))
								{
									categories.Add(new BusCategory(HartOperations.HartBasic, HartOperations.HartBasicName, BusCategory.CategoryType.Digital));
								}
							}
						}
					}
				}
			}

			try
			{
				ChannelInfoFdt2 channelInfo = _interopInfoProvider.ChannelInfo;
				if (channelInfo != null)
				{
					data.ChannelInfo = channelInfo;
				}

				if (_dtmProxy.ProcessData != null)
				{
					// A process data failure is swallowed so the remaining parameters are still
					// produced; the XML simply lacks process data.
					try
					{
						data.ProcessDataInfo = _dtmProxy.ProcessData.EndGetProcessData(_dtmProxy.ProcessData.BeginGetProcessData(protocolId, null, null));
					}
					catch
					{
						data.ProcessDataInfo = null;
					}
				}

				// Network and address data are only included when protocolId, possibly the FSK id,
				// is one of the provider's required protocols.
				if (_dtmProxy.NetworkData != null && _interopInfoProvider.RequiredProtocols.Any(protocol => protocol.ProtocolId == protocolId))
				{
					data.NetworkDataInfo = GetNetworkInfo2(protocolId, refresh: true);
					data.AddressInfo = _dtmProxy.NetworkData.GetAddressInfo(protocolId);
				}

				if (_dtmProxy.InstanceData != null)
				{
					data.ModificationInDtm = _dtmProxy.InstanceData.ModifiedInDtm;
				}

				if (_dtmProxy.DeviceData != null)
				{
					data.ModificationInDevice = _dtmProxy.DeviceData.ModifiedInDevice;
				}

				return TransformerXmlHelper.ProcessXml(data.CreateXml(transformer, _dtmProxy.DtmSystemGuiLabel));
			}
			catch (Exception e)
			{
				LogEvent(LogEventTypeEnum.NonFatal, e.Message, e);
				return CreateDefaultParameterForDTM(transformer, type, modificationInDtm, _dtmProxy.DtmSystemGuiLabel);
			}
		}

		/// <summary>
		/// Builds parameter XML from the device type and modification state alone. A null GUI label
		/// becomes empty, and the active protocol ids are taken from the transformer's own
		/// ProtocolId.
		/// </summary>
		private string CreateDefaultParameterForDTM(DtmParameterSchemaTransformer transformer, DeviceTypeInfoFdt2 type, Fdt.Dtm.DataAccess.ModificationInDtm modificationInDtm, string guiLabel)
		{
			if (guiLabel == null)
			{
				guiLabel = string.Empty; 
			}

			return TransformerXmlHelper.ProcessXml(transformer.CreateParameterXml(type, modificationInDtm, guiLabel: guiLabel, activeProtocolIds: transformer.ProtocolId.ToList()));
		}

		/// <summary>
		/// A cached entry is returned only when refresh is false. Otherwise the proxy is queried
		/// and the entry replaced, and a null result is cached as well. For example: a first call
		/// with refresh false fetches and stores, a second returns the stored value, and refresh
		/// true fetches anew. Callers must check that NetworkData is non-null.
		/// </summary>
		private NetworkInfoFdt2 GetNetworkInfo2(Guid guid, bool refresh)
		{
			if (_networkInfoCache.ContainsKey(guid) && !refresh)
			{
				return _networkInfoCache[guid];
			}

			NetworkInfoFdt2 info = _dtmProxy.NetworkData.GetNetworkDataInfo(guid);
			if (_networkInfoCache.ContainsKey(guid))
			{
				_networkInfoCache.Remove(guid);
			}

			_networkInfoCache.Add(guid, info);
			return info;
		}

		/// <summary>
		/// Returns false when no transformer exists or any step throws (logged as non-fatal), and
		/// true otherwise; a thrown FdtInteropException from the transformer lookup also ends as
		/// false.
		/// </summary>
		bool IDtmParameter.SetParameters(string parameterPath, string xmlDocument)
		{
			try
			{
				DtmParameterSchemaTransformer transformer = GetDtmParameterSchemaTransformer();
				if (transformer == null)
				{
					return false;
				}

				DtmParameterData parameterData = DtmParameterData.CreateFromXml(transformer, xmlDocument);
				IReadOnlyCollection<BusProtocol> requiredProtocols = _interopInfoProvider.RequiredProtocols;
				List<Guid> activeProtocols = parameterData.ActiveProtocols;
				if (activeProtocols != null && requiredProtocols != null && requiredProtocols.Any())
				{
					IReadOnlyCollection<BusProtocol> actProtocols = ((IDtmActiveProtocolsService)_interopInfoProvider).ActiveProtocols;
					// Active protocols change only when the XML list differs from the current set
					// in count or membership. The new set is the required protocols named in the
					// list, and an empty result leaves the DTM untouched. For example, current
					// {A}, XML [A, B] and required {A, B, C} give {A, B}.
					if (actProtocols.Count() != activeProtocols.Count || actProtocols.Any(rp => activeProtocols.Contains(rp.ProtocolId) == false))
					{
						List<BusProtocol> newActiveProtocols = requiredProtocols.Where(rp => activeProtocols.Contains(rp.ProtocolId)).ToList();
						if (newActiveProtocols.Any())
						{
							((IDtmActiveProtocolsService)_interopInfoProvider).SetActiveProtocolsToDtm(newActiveProtocols);
						}
					}
				}

				if (parameterData.AddressInfo != null)
				{
					AddressInfo addressInfo = parameterData.AddressInfo;
					AddChannelIdIfMissing(_dtmProxy.NetworkData, ref addressInfo);
					_dtmProxy.NetworkData.SetAddressInfo(addressInfo);
				}

				if (_dtmProxy.NetworkData != null && parameterData.NetworkDataInfo != null && parameterData.NetworkDataInfo.NetworkDataItems != null)
				{
					// Each incoming item is compared against the cached info for InteropProtocol,
					// and only changed items are written, after a missing id is filled in.
					NetworkDataInfo currentNetworkDataInfo = GetNetworkInfo2(InteropProtocol.ProtocolId, refresh: false);
					List<NetworkData> networkItems = parameterData.NetworkDataInfo.NetworkDataItems.OfType<NetworkData>().ToList();
					foreach (NetworkData networkData in networkItems)
					{
						// A foreach variable cannot be passed by ref, so the copy is what
						// AddChannelIdIfMissing updates and what gets written.
						NetworkData item = networkData;
						if (NetworkDataIterop.CheckForChanges(currentNetworkDataInfo, networkData) == true)
						{
							AddChannelIdIfMissing(currentNetworkDataInfo, ref item);
							_dtmProxy.NetworkData.SetNetworkData(item);
						}
					}
				}
			}
			catch (Exception e)
			{
				LogEvent(LogEventTypeEnum.NonFatal, e.Message, e);
				return false;
			}

			return true;
		}

		string IDtmSingleInstanceDataAccess.GetItemList()
		{
			return StringLookup.aw(300162675);
		}

		string IDtmSingleInstanceDataAccess.Read(string name)
		{
			Marshal.ThrowExceptionForHR(E_FAIL);
			return null;
		}

		string IDtmSingleInstanceDataAccess.Write(string name)
		{
			Marshal.ThrowExceptionForHR(E_FAIL);
			return null;
		}

		/// <summary>
		/// Does nothing without a logging aspect; otherwise it tags each event with the module
		/// name, the DTM system tag as a string and its GUI label.
		/// </summary>
		protected override void LogEvent(LogEventTypeEnum type, string message, params object[] data)
		{
			if (EventLoggingAspect == null)
			{
				return;
			}

			LogEvent logEvent = new LogEvent
			{
				Type = type,
				Source = InternalModuleInfo.ModuleName,
				DtmId = GuidConverter.GuidToString(_dtmProxy.DtmSystemTag),
				DtmSystemGuiLabel = _dtmProxy.DtmSystemGuiLabel,
				Message = message,
				Data = data
			};
			EventLoggingAspect.LogEvent(logEvent);
		}

		protected DtmParameterSchemaTransformer GetDtmParameterSchemaTransformer()
		{
			try
			{
				return _transformerManager.GetDtmParameterSchemaTransformer(InteropProtocol.ProtocolId);
			}
			catch (Exception e)
			{
				string message = FdtInteropResources.Fdt1InteropDtm003 + Environment.NewLine + e;
				LogEvent(LogEventTypeEnum.Fatal, message);
				throw new FdtInteropException(this, FdtInteropResources.Fdt1InteropDtm003, e);
			}
		}

		/// <summary>
		/// Acts only when the address info holds exactly one device address whose Id is 0. It then
		/// copies the Id of the first NetworkData item the proxy reports for that address's
		/// protocol. For example, [{Id 0}] with items [NetworkData Id 5] becomes [{Id 5}].
		/// </summary>
		private static void AddChannelIdIfMissing(INetworkData networkData, ref AddressInfo addressInfo)
		{
			if (networkData == null)
			{
				return;
			}

			if (addressInfo?.DeviceAddresses == null || addressInfo.DeviceAddresses.Count == 0)
			{
				return;
			}

			FdtList<DeviceAddress> addresses = addressInfo.DeviceAddresses;
			if (addresses.Count > 1)
			{
				return;
			}

			if (addresses[0].Id != 0)
			{
				return;
			}

			FdtList<NetworkDataItem> items = networkData.GetNetworkDataInfo(addressInfo.ProtocolId)?.NetworkDataItems;
			if (items == null || items.Count == 0)
			{
				return;
			}

			if (!(items.FirstOrDefault(item => item is NetworkData) is NetworkData networkDataItem))
			{
				return;
			}

			int newId = networkDataItem.Id;
			addressInfo.DeviceAddresses[0].Id = newId;
		}

		/// <summary>
		/// Unlike the address overload, this one fills a zero Id only when the network info holds
		/// exactly one NetworkData item; with two or more it leaves the Id at 0.
		/// </summary>
		private static void AddChannelIdIfMissing(NetworkDataInfo networkInfo, ref NetworkData networkData)
		{
			if (networkInfo == null)
			{
				return;
			}

			if (networkData == null)
			{
				return;
			}

			if (networkData.Id != 0)
			{
				return;
			}

			FdtList<NetworkDataItem> items = networkInfo.NetworkDataItems;
			if (items == null || items.Count == 0)
			{
				return;
			}

			List<NetworkData> networkDataItems = items.OfType<NetworkData>().ToList();
			if (networkDataItems.Count != 1)
			{
				return;
			}

			networkData.Id = networkDataItems[0].Id;
		}

		private DtmInfoFdt2 GetFdt2DtmInfo()
		{
			// The catalog proxy is disposed when the block ends, so the returned DtmInfo is cloned
			// before leaving it.
			using (ICatalogProxy proxy = base.IocContainer.Resolve<IDtmRuntimeProject>(true).GetCatalogProxy())
			{
				return ((IDtmInfoEntryFdt2)proxy.GetDeviceTypeInfoEntry(_interopInfoProvider.TypeInfoProvider).DTM).DtmInfoFdt2.Clone();
			}
		}

		/// <summary>
		/// Keeps the protocols that both appear among the topology's matches for the two system
		/// tags and are supported by the transformer manager. With HART interoperability on and
		/// both variants present, FSK is dropped when active and required protocols exist, and
		/// basic is dropped otherwise, so that InteropProtocol settles on one variant.
		/// </summary>
		public IReadOnlyCollection<BusProtocol> GetInteroperableProtocol(Guid dtmSystemTag, Guid ownerSystemTag)
		{
			IReadOnlyCollection<BusProtocol> protocolsInterop = Fdt2DatatypeHelper.GetMatches(base.IocContainer.Resolve<IDtmRuntimeProject>(true).RuntimeTopology.GetMatchingProtocols(dtmSystemTag, ownerSystemTag), _transformerManager.SupportedProtocols);

			if (BaseAspects.HartBasicAndFskInteroperabilityEnabled == true && protocolsInterop.Any(HartOperations.IsHartBasic) && protocolsInterop.Any(HartOperations.IsHartFsk))
			{
				protocolsInterop = _hasActiveAndRequiredProtocols ? protocolsInterop.Where(protocol => HartOperations.IsHartFsk(protocol) == false).ToList() : protocolsInterop.Where(protocol => HartOperations.IsHartBasic(protocol) == false).ToList();
			}

			return protocolsInterop;
		}
	}
}
