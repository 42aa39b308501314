/*
 * Represents one FDT3 DTM entry of a DTM list on top of DtmListItemBase. It keeps the FDT3 view of
 * the DTM data and the container manager. Runtime work goes through the container manager, keyed
 * by SystemTag, and every container holder it hands out is disposed once the call is done.
 * ImportDtm writes the imported data subsets into the persistent dataset inside a transaction
 * while the data is locked, saves the engineering data, and then creates the DTM or marks it as
 * not started. ExportDtm gathers an address, channel nodes, catalog info and, optionally, the
 * dataset into an Fdt3DtmNode.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using Fdt.Dtm;
using Fdt.Dtm.Network;
using Fdt.Frame;
using Fdt.Frame.Network;
using Fdt.Frame.ExtensionMethods;
using Fdt.Frame.ImportExport;
using Fdt;
using Fdt.Frame.Operations;
using Fdt.Frame.Storage;
using Fdt.Frame.Communication;
using Fdt.Frame.Storage.UIElements;
using Fdt3.Extensions;
using Fdt.Frame.Persistence;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt3;
using MelmeNix.DtmRuntime.Fdt3.Resources;

namespace MelmeNix.DtmRuntime.Fdt3.Project
{
	internal class ListItemFdt3 : DtmListItemBase, ILoggingAspectProvider, IDtmRuntimeListItem, IDTMListItem, IDtmRuntimeListItemFdt3, IFdt3DtmListItem
	{
		readonly IDtmContainerManagerFdt3 m_containerManager;
		readonly IDtmDataFdt3 m_dataFdt3;




		public ListItemFdt3(IBaseAspects aspects, IDtmContainerManagerFdt3 containerManager, IDtmRuntimeDtmList dtmList, IDtmData dtmData, ITypeInfoProvider typeInfo) : base(aspects, dtmList, dtmData, typeInfo)
		{
			// Any dtmData that is not IDtmDataFdt3 makes the constructor throw, so m_dataFdt3 is
			// never null afterwards; containerManager is stored without a check.
			m_dataFdt3 = dtmData as IDtmDataFdt3 ?? throw new ArgumentException(Resources.Fdt3ContainerResources.DtmDataSetMustBeFdt3, "dtmData");
			m_containerManager = containerManager;
		}




		#region IFdt3DtmListItem

		/// <summary>
		/// Builds a new array on every read: it holds one entry per required protocol whose FDT3
		/// bus address and whose DeviceAddresses are both non-null, in protocol order. Any
		/// exception from the lookup is replaced by DTMFunctionNotSupportedException.
		/// </summary>
		public AddressInfo[] AddressInfos
		{
			get
			{
				List<AddressInfo> addressInfos = new List<AddressInfo>();

				try
				{
					foreach (BusProtocol busProtocol in DtmData.DeviceTypeInfo.RequiredProtocols)
					{
						AddressInfo addressInfo = m_dataFdt3.GetFdt3BusAddress(busProtocol.ProtocolId);

						if (addressInfo != null && addressInfo.DeviceAddresses != null)
						{
							addressInfos.Add(addressInfo);
						}
					}
				}
				catch (Exception)
				{
					throw new DTMFunctionNotSupportedException(null, DTMID, DtmRuntimeFdt3Resources.DtmFunctionNotSupportedExceptionCannotRequestDeviceAddress);
				}
				return addressInfos.ToArray();
			}
		}

		public ITypeInfoProviderFdt3 TypeInfoProviderFdt3
		{
			get { return (ITypeInfoProviderFdt3)DTMTypeInfo; }
		}

		public DTMStateEnum DTMState
		{
			get
			{
				// Stays at default(DTMStateEnum) unless the container manager finds the DTM and
				// runs the callback.
				DTMStateEnum dtmState = default(DTMStateEnum);
				m_containerManager.TryGetDtmAndExecute(SystemTag
					, (container) =>
					{
						dtmState = container.DTMState;
					}
					, null
				);

				return dtmState;
			}
		}

		public Icon DeviceIcon
		{
			get { return DtmData.DeviceTypeInfo.DeviceIcon; }
		}

		public void StartNewDtm()
		{
			// The holder is disposed right after the engineering data is saved, so the save
			// happens while the new DTM is still held.
			using (m_containerManager.StartNewDtm(DtmData, false))
			{
				SaveEngineeringData();
			}
		}

		public bool WaitForRunningState()
		{
			// Returns false without waiting when no container exists for SystemTag; otherwise the
			// holder is disposed after WaitForStarted returns.
			DtmContainerHolder dtmContainerHolder = m_containerManager.TryGetDtmContainer(SystemTag);

			if (dtmContainerHolder == null)
			{
				return false;
			}
			using (dtmContainerHolder)
			{
				return dtmContainerHolder.DtmContainer.WaitForStarted(false);
			}
		}

		public IStaticFunctionProxyFdt3 OpenStaticFunction(FdtList<NetworkDataItem> dataItems)
		{
			return new StaticFunctionProxyFdt3(this, this, dataItems);
		}

		public override IDTMProxy OpenDTM()
		{
			// The proxy is initialised with the container taken from the holder, and the holder
			// itself is disposed when the method returns.
			using (DtmContainerHolder dtmContainerHolder = m_containerManager.LoadDtm(SystemTag))
			{
				DtmProxyFdt3 dtmProxy = new DtmProxyFdt3(this);
				dtmProxy.Init((IDtmContainerFdt3)dtmContainerHolder.DtmContainer, DtmList, DtmList.Topology);
				return dtmProxy;
			}
		}

		public ICustomBusAddress GetCustomBusAddress(Guid protocolId)
		{
			// Only the first device address of the first AddressInfo with a matching protocol is
			// used. The result is null when no info matches, when it has no addresses, when no
			// provider is registered, or when the provider does not support the protocol.
			AddressInfo addressInfo = AddressInfos.FirstOrDefault(a => a.ProtocolId == protocolId);

			if (addressInfo == null || addressInfo.DeviceAddresses.Count == 0)
			{
				return null;
			}
			ICustomBusAddressProviderFdt3 customBusAddressProvider = IocContainer.Resolve<ICustomBusAddressProviderFdt3>(false);

			if (customBusAddressProvider == null || !customBusAddressProvider.IsProtocolSupported(protocolId))
			{
				return null;
			}
			return customBusAddressProvider.GetBusAddressForFdt3(protocolId, addressInfo.DeviceAddresses[0]);
		}
		#endregion

		public override void RemoveAndDisposeDtm(bool force)
		{
			try
			{
				DtmContainerHolder dtmContainerHolder = m_containerManager.TryGetDtmContainer(SystemTag);

				if (dtmContainerHolder != null)
				{
					// The container is taken out of the holder before the holder is disposed, so
					// DisposeRequest can still reach it afterwards.
					IDtmContainerFdt3 dtmContainerFdt3 = (IDtmContainerFdt3)dtmContainerHolder.DtmContainer;
					dtmContainerHolder.Dispose();
					dtmContainerFdt3.DisposeRequest(force);
				}
			}
			catch (Exception)
			{
				// When force is true, any failure is swallowed so that the base removal still
				// runs; when force is false, the exception propagates and the base removal is
				// skipped.
				if (!force)
				{
					throw;
				}
			}
			base.RemoveAndDisposeDtm(force);
		}

		public void ImportDtm(ImportOverallArguments importOverallArgs, DtmNode dtmNode, Dictionary<TopologyNode, TopologyNode> importIDMap)
		{
			// The cast throws InvalidCastException if dtmNode is not an Fdt3DtmNode.
			Fdt3DtmNode fdt3DtmNode = (Fdt3DtmNode)dtmNode;

			DtmData.XmlParameterTag = fdt3DtmNode.DtmSystemGuiLabel;

			ImportBehavior importBehavior = importOverallArgs.Behavior;

			// Stored data is imported only when the arguments ask for it and the node carries both
			// a dataset and instance data. Otherwise nothing is written, and a fresh DTM is
			// started unless NotStartDtm is set.
			if (importOverallArgs.WithDtmData && fdt3DtmNode.ImportExportDataset != null && fdt3DtmNode.ImportExportDataset.InstanceData != null)
			{
				// The stored data stays locked from here until Unlock below (also when the copy
				// fails), so the transaction and the child id mapping are written as one step.
				DtmData.Lock(out _);
				try
				{
					ImportExportDataset importExportDataset = fdt3DtmNode.ImportExportDataset;

					Fdt.Frame.Storage.IDataset dataset = DtmData.PersistentData;

					dataset.StartTransaction();
					try
					{
						dataset.FormatId = importExportDataset.FormatId;
						// The subset dictionary, and then each subset, is flagged as locked before
						// it is changed and unflagged after its descriptor is set.
						IDataSubsetDictionary dataSubsets = dataset.InstanceData;
						((IDatasetLockReceiver)dataSubsets).OnDatasetLocked(true);

						foreach (ImportExportDataSubset importExportDataSubset in importExportDataset.InstanceData)
						{
							IDataSubset dataSubset;

							// Keys that already exist are overwritten through WriteData and
							// missing keys are added. Subsets that exist in the dataset but not in
							// the import are left as they are.
							if (dataSubsets.ContainsKey(importExportDataSubset.Key))
							{
								dataSubset = dataSubsets[importExportDataSubset.Key];
								((IDatasetLockReceiver)dataSubset).OnDatasetLocked(true);
								dataSubset.WriteData(importExportDataSubset.Data);
							}
							else
							{
								dataSubset = dataSubsets.Add(importExportDataSubset.Key, importExportDataSubset.Data);
								((IDatasetLockReceiver)dataSubset).OnDatasetLocked(true);
							}
							dataSubset.Descriptor = importExportDataSubset.Descriptor;
							((IDatasetLockReceiver)dataSubset).OnDatasetLocked(false);
						}
						((IDatasetLockReceiver)dataSubsets).OnDatasetLocked(false);
					}
					catch (Exception)
					{
						// The transaction is closed with false and the exception rethrown, so
						// CloseTransaction(true) runs only after every subset has been written.
						dataset.CloseTransaction(false);
						throw;
					}
					dataset.CloseTransaction(true);

					if (importBehavior.NotStartDtm)
					{
						// The id map is kept in the data only when the DTM is not created now;
						// otherwise it is passed straight to CreateDtmFromImportData.
						DtmData.ChildIdMapping = importIDMap;
					}
				}
				finally
				{
					DtmData.Unlock();
				}

				// Runs after Unlock and before any DTM is created.
				SaveEngineeringData();

				if (!importBehavior.NotStartDtm)
				{
					try
					{
						// Only the creation matters here: the returned holder is disposed at once.
						using (m_containerManager.CreateDtmFromImportData(DtmData, importIDMap))
						{
						}
					}
					catch (DTMNotInstalledException)
					{
						// A missing DTM installation fails the import unless
						// SucceedEvenDtmNotInstalled is set.
						if (!importBehavior.SucceedEvenDtmNotInstalled)
						{
							throw;
						}
					}
				}
				else
				{
					DtmData.ImportedButNotStarted = true;
				}
			}
			else if (!importBehavior.NotStartDtm)
			{
				StartNewDtm();
			}
		}

		public void ReplaceByNewDeviceType(ITypeInfoProvider typeInfo)
		{
			DtmData.InitalizeDeviceTypeInfo(typeInfo);
			SaveEngineeringData();
		}

		public void OnChildDtmEvent(ChildDtmEventArguments args)
		{
			m_containerManager.LoadDtmAndExecute(SystemTag
				, (dtmContainer) =>
				{
					((IDtmContainer)dtmContainer).OnChildDtmEvent(args);
				}
			);
		}

		public DtmNode ExportDtm(bool withDtmData, ExportBehavior exportBehavior)
		{
			// AddressInfos is rebuilt on each access in these checks. The address stays empty when
			// there is no single usable address. For example, with protocol A holding one address
			// "3" and protocol B holding an empty list, the cleaned list keeps only A and the
			// export address becomes "3". With two infos that both have addresses, it becomes the
			// multiple-address-info text.
			string address = String.Empty;

			if (AddressInfos != null && AddressInfos.Length == 1
				&& AddressInfos[0].DeviceAddresses != null && AddressInfos[0].DeviceAddresses.Count == 1)
			{
				address = AddressInfos[0].DeviceAddresses[0].Address;
			}
			else if (AddressInfos != null && AddressInfos.Length == 1
				&& AddressInfos[0].DeviceAddresses != null && AddressInfos[0].DeviceAddresses.Count > 1)
			{
				address = DtmRuntimeFdt3Resources.ExportMultipleDeviceAddressesDetected;
			}
			else if (AddressInfos != null && AddressInfos.Length > 1)
			{
				FdtList<AddressInfo> addressInfosCleaned = new FdtList<AddressInfo>();

				foreach (AddressInfo addressInfo in AddressInfos)
				{
					if (addressInfo.DeviceAddresses != null && addressInfo.DeviceAddresses.Count > 0)
					{
						addressInfosCleaned.Add(addressInfo);
					}
				}

				if (addressInfosCleaned.Count == 1 && addressInfosCleaned[0].DeviceAddresses != null && addressInfosCleaned[0].DeviceAddresses.Count == 1)
				{
					address = addressInfosCleaned[0].DeviceAddresses[0].Address;
				}
				else if (addressInfosCleaned.Count == 1 && addressInfosCleaned[0].DeviceAddresses != null && addressInfosCleaned[0].DeviceAddresses.Count > 1)
				{
					address = DtmRuntimeFdt3Resources.ExportMultipleDeviceAddressesDetected;
				}
				else if (addressInfosCleaned.Count > 1)
				{
					address = DtmRuntimeFdt3Resources.ExportMultipleAddressInfoDetected;
				}
			}

			// new Guid(DTMID) throws FormatException when DTMID is not in a GUID format. The
			// dataset is read only when withDtmData is true.
			return new Fdt3DtmNode
			{
				ChannelNodes = GetCommunicationChannelNodes(withDtmData),
				DtmInfo = GetDtmInfo(),
				ImportExportDataset = withDtmData ? GetImportExportDataset() : null,
				DtmSystemGuiLabel = TAG,
				DtmSystemTag = new Guid(DTMID),
				ActiveType = ((ITypeInfoProviderFdt3)DTMTypeInfo).Fdt3TypeInfo,
				Address = address
			};
		}

		protected override void OnDtmDataRecordChanged(object invoker, UserInformation userInfo, string uiDescription, string recordName)
		{
			// not supported by Fdt3
		}

		protected override void OnDtmDataDataChanged(object invoker, string dataName)
		{
			// Every data change, whatever dataName is, is reported as a parameter change of this
			// DTMID.
			DtmListEvents.OnDtmParameterChanged(DtmList, DTMID);
		}

		protected void LogEvent(LogEventTypeEnum type, string message, params object[] data)
		{
			// Logging is silently skipped when no event logging aspect is present.
			if (EventLoggingAspect == null)
			{
				return;
			}
			LogEvent logEvent = new LogEvent()
			{
				Type = type,
				Source = InternalModuleInfo.ModuleName,
				DtmSystemGuiLabel = TAG,
				DtmId = DTMID,
				Message = message,
				Data = data
			};
			EventLoggingAspect.LogEvent(logEvent);
		}

		private ImportExportDataset GetImportExportDataset()
		{
			Fdt.Frame.Storage.IDataset instanceData = DtmData.PersistentData;

			FdtList<ImportExportDataSubset> bulkData = new FdtList<ImportExportDataSubset>();

			FdtList<ImportExportDataSubset> dataSubsets = new FdtList<ImportExportDataSubset>();

			// Each persistent instance subset becomes one export subset with the same key,
			// descriptor and data, read with ReadData at export time.
			dataSubsets.AddRange(
				instanceData.InstanceData.Select(
					instanceKeyValuePair =>
					{
						return new ImportExportDataSubset(
							instanceKeyValuePair.Value.Key,
							instanceKeyValuePair.Value.ReadData()
						)
						{
							Descriptor = instanceKeyValuePair.Value.Descriptor
						};
					}
				)
			);

			return new ImportExportDataset(instanceData.FormatId, dataSubsets.GetValidList())
			{
				BulkData = bulkData.GetValidList()
			};
		}

		private DtmInfo GetDtmInfo()
		{
			using (ICatalogProxy catalogProxy = DtmList.GetCatalogProxy())
			{
				// The catalog proxy is disposed once the lookup finishes. The casts throw if the
				// catalog entry or its info is not of the FDT3 kind.
				return (DtmInfo)((IDtmInfoEntryFdt3)catalogProxy.GetDeviceTypeInfoEntry(DtmData.DeviceTypeInfo).DTM).DtmInfoFdt3.Clone();
			}
		}




		#region IDtmRuntimeListItem
		/// <summary>
		/// The explicit interface members below forward directly to the same-named members that
		/// this class and its base provide.
		/// </summary>
		IDtmData IDtmRuntimeListItem.DtmData
		{
			get { return DtmData; }
		}

		void IDtmRuntimeListItem.SaveEngineeringData()
		{
			SaveEngineeringData();
		}

		void IDtmRuntimeListItem.LoadEngineeringData()
		{
			LoadEngineeringData();
		}
		#endregion



		#region IDTMListItem
		string IDTMListItem.DTMID
		{
			get
			{
				return DTMID;
			}
		}

		Guid IDTMListItem.SystemTag
		{
			get
			{
				return SystemTag;
			}
		}
		string IDTMListItem.TAG
		{
			get { return TAG; }
		}

		ITypeInfoProvider IDTMListItem.DTMTypeInfo
		{
			get
			{
				return DTMTypeInfo;
			}
		}

		ITypeInfoProvider IDTMListItem.OriginalTypeInfo
		{
			get
			{
				return OriginalTypeInfo;
			}
		}

		ICustomAttributes IDTMListItem.CustomAttributes
		{
			get
			{
				return CustomAttributes;
			}
		}

		bool IDTMListItem.IsInstalled
		{
			get
			{
				return IsInstalled;
			}
		}

		IReadOnlyCollection<BusProtocol> IDTMListItem.GetActiveProtocols()
		{
			return GetActiveProtocols();
		}
		#endregion
	}
}
