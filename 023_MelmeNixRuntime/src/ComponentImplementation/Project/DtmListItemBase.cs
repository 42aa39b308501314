/*
 * Base for a DTM entry in a DtmList, built around an IDtmData record. The constructor subscribes
 * to the record's RecordChanged and DataChanged events, which subclasses handle, and it sets or
 * updates the device type info. RemoveAndDisposeDtm removes those subscriptions and detaches the
 * item from both record and list. Identity properties read through to the record, while opening,
 * shutdown, addressing, import, export and change notifications are left to subclasses.
 * GetCommunicationChannelNodes lists channels either from the opened DTM or from the project
 * topology.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Fdt;
using Fdt.Frame;
using Fdt.Frame.ImportExport;
using Fdt.InteractionManager;
using Fdt.InteractionManager.Interfaces;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.ComponentImplementation.Project
{
	/// <summary>
	///   Vom Container angelegte bzw. geladene DTM Info.
	/// </summary>
	abstract internal class DtmListItemBase : BaseAspects, IDTMListItem
	{
		#region Attributes

		private Guid? _systemTag;

		#endregion

		#region Properties

        public IDtmData DtmData { get; internal set; }

		protected DtmList DtmList { get; private set; }

		public string DTMID
		{ 
			get
			{
				return DtmData.DtmId;  
			}
		}

		public Guid SystemTag
		{
			get
			{
				// The DTM id is parsed into a Guid on first read and cached, so later changes to
				// the record do not alter it. An id that is not a Guid string makes the Guid
				// constructor throw a FormatException.
				return _systemTag ?? (_systemTag = new Guid(DTMID)).Value;
			}
		}

        public string TAG 
        {  
            get
            {
                return DtmData.XmlParameterTag;
            }
        }

		public TypeInfoProvider DTMTypeInfo
		{
			get
			{
				return DtmData.DeviceTypeInfo;
			}
		}

		public TypeInfoProvider OriginalTypeInfo
		{
			get
			{
				return DtmData.OriginalDeviceTypeInfo;
			}
		}

	    public ICustomAttributes CustomAttributes
	    {
	        get { return DtmData.CustomAttributes; }
	    }

		public bool IsInstalled
		{
			get
			{
				// An item already detached from its list reports not installed instead of
				// throwing.
				if (DtmList == null) { return false; }

                using (var catalog = DtmList.GetCatalogProxy())
				{
					// Either the current or the original device type being in the catalog counts
					// as installed. The catalog proxy is disposed after the check.
					return catalog.IsInCatalog(DTMTypeInfo) ||
						catalog.IsInCatalog(OriginalTypeInfo);
				}
			}
		}

        public IEnumerable<BusCategory> GetActiveProtocols()
        {
            return DtmData.ActiveProtocols;
        }

		#endregion

		#region Methods

        protected DtmListItemBase(BaseAspects baseAspects, DtmList dtmList, IDtmData dtmData,
            TypeInfoProvider typeInfoProvider)
            : base(baseAspects)
		{
			DtmList = dtmList;
            this.DtmData = dtmData;
            this.DtmData.RecordChanged += this.OnDtmDataRecordChanged;
            this.DtmData.DataChanged += this.OnDtmDataDataChanged;
            // Without a provider, the record's type info stays as loaded. A record with no type
            // info yet is initialised from the provider. A record that already has type info only
            // gets its active type updated, and that change is flushed at once.
            if (typeInfoProvider != null)
            {
                if (this.DtmData.DeviceTypeInfo == null)
                {
                    this.DtmData.InitalizeDeviceTypeInfo(typeInfoProvider);
                }
				else
				{
				    this.DtmData.UpdateActiveDeviceTypeInfo(typeInfoProvider);
					SaveEngineeringData();
				}
            }
		}

	    protected abstract void OnDtmDataRecordChanged(object sender, UserInformation userInfo, string changedData,
	                                       string changeInfo);

	    protected abstract void OnDtmDataDataChanged(object sender, string parameter);

        public virtual void RemoveAndDisposeDtm(bool force)
        {
            // The guard lets a second call skip the unsubscribe. Afterwards DtmList is null, so
            // IsInstalled returns false.
            if (this.DtmData != null)
            {
                this.DtmData.RecordChanged -= this.OnDtmDataRecordChanged;
                this.DtmData.DataChanged -= this.OnDtmDataDataChanged;
                this.DtmData = null;
            }
            this.DtmList = null;
        }

		public void SaveEngineeringData()
		{
            DtmData.Flush();
		}

		public void LoadEngineeringData()
		{
            DtmData.Refresh();
		}

        public abstract DTMStateEnum DTMState { get; }
        public abstract DTMStateMachineEnum FdtDtmState { get; }
        public abstract Icon DeviceIcon
        { get; }

        public abstract IDTMProxy OpenDTM(); 
        public abstract IDTMProxy OpenDTM(FDTVersion fdtVersion, DTMStateMachineEnum dtmState, bool initNew);
        public abstract string GetDeviceAddressAsString(Guid protocolId);
        public abstract ICustomBusAddress GetCustomBusAddress(Guid protocolId);
        abstract internal void ShutdownDtm(bool forced);
        abstract internal void OnAddressInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses);
        abstract internal void OnNetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems);
        abstract internal void OnInstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData);
        abstract internal void OnInstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData);
        abstract internal void OnDeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData);
        abstract internal void OnProcessDataInfoChanged(Guid childSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos);

        abstract internal DtmNode ExportDtm(bool withDtmData, ExportBehavior behavior);
        abstract internal void ImportDtm(ImportOverallArguments overallArguments, DtmNode dtmNode, Dictionary<TopologyNode, TopologyNode> childIdMapping);

        internal void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
		{
            // Every entry is tagged with this DTM's id and with TAG as the GUI label.
            LogEvent evt = new LogEvent { Type = eventType, DtmId = DTMID, DtmSystemGuiLabel = TAG, Message = message, Data = parameters };
			LogEvent(evt);
		}

        protected FdtList<CommunicationChannelNode> GetCommunicationChannelNodes(bool allowedToStartDtm)
        {
            FdtList<CommunicationChannelNode> nodes = null;
            // With permission to start, the DTM is opened and each communication channel exports
            // its own node. The proxy is disposed afterwards.
            if (allowedToStartDtm)
            {
                using (IDTMProxy dtm = OpenDTM())
                {
                    if (dtm.HasCommChannels)
                    {
                        nodes = new FdtList<CommunicationChannelNode>();
                        nodes.AddRange(dtm.CommChannelInfos.Select((channelProxy) => {
                            return channelProxy.Export();
                        }));
                    }
                }
            }
            else
            {
                // Without starting the DTM, each child of its topology node yields one channel,
                // whose id and label are read relative to this node's id.
                var node = DtmList.Topology.AllNodes[DTMID];
                if (node.ChildNodes.Any())
                {
                    nodes = new FdtList<CommunicationChannelNode>();
                    foreach(var chanNode in node.ChildNodes)
                    {
                        var chan = new CommunicationChannelNode(chanNode.GetCommChannelID(node.NodeID),
                            chanNode.GetCommChannelLabel(node.NodeID));
                        nodes.Add(chan);
                    }
                }
            }
            // nodes stays null when no channel exists and is passed to GetValidList as is.
            return nodes.GetValidList();
        }
		#endregion
	}
}
