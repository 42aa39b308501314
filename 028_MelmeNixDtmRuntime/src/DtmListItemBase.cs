/*
 * Base for a list entry that wraps one IDtmData record and its owning DTM list. Its identity and
 * type-info properties read through to that record on every access. The constructor stores the
 * list and data, reconciles the record's type info, and hooks the record's change events to
 * abstract handlers. RemoveAndDisposeDtm removes those hooks and clears both references. Derived
 * classes supply OpenDTM, which GetCommunicationChannelNodes uses when it may start the DTM.
 */
using Fdt;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;
using System.Collections.Generic;
using System.Linq;

namespace MelmeNix.DtmRuntime
{
    public abstract class DtmListItemBase : BaseAspects
    {
        protected readonly DTMListEvents DtmListEvents;

        public IDtmData DtmData { get; private set; }

        private void SetDtmData(IDtmData dtmData)
        {
            DtmData = dtmData;
        }

        protected IDtmRuntimeDtmList DtmList { get; private set; }

        private void SetDtmRuntimeDtmList(IDtmRuntimeDtmList dtmList)
        {
            DtmList = dtmList;
        }

        /// <summary>
        /// These read DtmData on each access, so they need it to be set; after RemoveAndDisposeDtm
        /// it is null.
        /// </summary>
        public string DTMID => DtmData.DtmId;

        public System.Guid SystemTag => DtmData.SystemTag;

        public string TAG => DtmData.XmlParameterTag;

        public ITypeInfoProvider DTMTypeInfo => DtmData.DeviceTypeInfo;

        public ITypeInfoProvider OriginalTypeInfo => DtmData.OriginalDeviceTypeInfo;

        public ICustomAttributes CustomAttributes => DtmData.CustomAttributes;

        public bool IsInstalled => IsDtmInstalled();

        public IReadOnlyCollection<BusProtocol> GetActiveProtocols()
        {
            return DtmData.ActiveProtocols;
        }

        public abstract IDTMProxy OpenDTM();

        protected abstract void OnDtmDataRecordChanged(object sender, UserInformation userInfo, string changedData, string changeInfo);
        protected abstract void OnDtmDataDataChanged(object sender, string parameter);

        //Allow derived class hook up other members e.g. CustomAttributes.
        protected DtmListItemBase(IBaseAspects baseAspects, IDtmRuntimeDtmList dtmList, IDtmData dtmData, ITypeInfoProvider typeInfoProvider) : base(baseAspects)
        {
            SetDtmRuntimeDtmList(dtmList);

            // The list's Events object is cast to DTMListEvents, so any other implementation
            // throws InvalidCastException here.
            DtmListEvents = (DTMListEvents)DtmList.Events;

            SetDtmData(dtmData);

            // A null provider leaves the type info as it is. A record without type info is
            // initialised from the provider. A record that has type info is updated and then
            // flushed at once.
            if (typeInfoProvider != null)
            {
                if (DtmData.DeviceTypeInfo == null)
                {
                    //Back from Catalog or file.
                    DtmData.InitalizeDeviceTypeInfo(typeInfoProvider);
                }
                else
                {
                    //For project loading..
                    DtmData.UpdateActiveDeviceTypeInfo(typeInfoProvider);
                    SaveEngineeringData();
                }
            }

            // The handlers are attached only after DtmData is set, so they can use it.
            DtmData.RecordChanged += OnDtmDataRecordChanged;
            DtmData.DataChanged += OnDtmDataDataChanged;
        }

        public virtual void RemoveAndDisposeDtm(bool force)
        {
            // The null check makes a repeated call skip the unsubscribe.
            if (DtmData != null)
            {
                DtmData.RecordChanged -= OnDtmDataRecordChanged;
                DtmData.DataChanged -= OnDtmDataDataChanged;

                SetDtmData(null);
            }
            SetDtmRuntimeDtmList(null);
        }

        public void SaveEngineeringData()
        {
            DtmData.Flush();
        }

        public void LoadEngineeringData()
        {
            DtmData.Refresh();
        }

        protected virtual bool IsDtmInstalled()
        {
            // After RemoveAndDisposeDtm the list is null, so the DTM then counts as not installed.
            if (DtmList == null)
            {
                return false;
            }

            // The DTM counts as installed if either its current or its original type info is in
            // the catalog. The catalog proxy is disposed either way.
            using (var catalogProxy = DtmList.GetCatalogProxy())
            {
                return catalogProxy.IsInCatalog(DTMTypeInfo) || catalogProxy.IsInCatalog(OriginalTypeInfo);
            }
        }

        protected Fdt.FdtList<CommunicationChannelNode> GetCommunicationChannelNodes(bool allowedToStartDtm)
        {
            FdtList<CommunicationChannelNode> ret = null;

            // When allowed, the DTM is opened, its channel infos are exported, and the proxy is
            // disposed. Otherwise the channel nodes are read from the topology by DTMID without
            // starting anything.
            if (allowedToStartDtm)
            {
                using (var dtmProxy = OpenDTM())
                {
                    if (dtmProxy.HasCommChannels)
                    {
                        ret = new FdtList<CommunicationChannelNode>();

                        ret.AddRange(dtmProxy.CommChannelInfos.Select(c => c.Export()));
                    }
                }
            }
            else
            {
                // This indexer lookup by DTMID expects the node to be in the topology.
                ITopologyNode deviceNode = DtmList.Topology.AllNodes[DTMID];

                if (deviceNode.ChildNodes.Any())
                {
                    ret = new FdtList<CommunicationChannelNode>();

                    foreach (ITopologyNode childTopNode in deviceNode.ChildNodes)
                    {
                        // The channel ID and label come from each child, relative to the device
                        // node's NodeID.
                        CommunicationChannelNode cc = new CommunicationChannelNode(childTopNode.GetCommChannelID(deviceNode.NodeID), childTopNode.GetCommChannelLabel(deviceNode.NodeID));

                        ret.Add(cc);
                    }
                }
            }

            // ret stays null when no channels are found, and that null is what is passed to
            // GetValidList.
            return Fdt3DatatypeHelper.GetValidList<CommunicationChannelNode>(ret);
        }
    }
}
