/*
 * Feeds FDT 1 interop DTM wrappers with data read live from an FDT 2 DTM container, and passes
 * reads and writes of active protocols through to that container. Only the owner system tag and
 * the type-info provider are fixed at construction. Every other member queries the container each
 * time it is read.
 */
using System;
using System.Collections.Generic;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Frame;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>
    /// This class is the data source for IDtm works like a static information facade to 
    /// the FDT 1.2.x container. The data comes from the FDT 2.0.0 container to make
    /// it able to behave like an FDT 1.2.x container. 
    /// </summary>
    internal class DtmInteropInfoProviderFdt1FromFdt2 : IDtmInteropInfoProviderFdt1, IDtmActiveProtocolsService
    {
        private readonly IDtmContainerFdt2 container;
        private readonly ITypeInfoProviderFdt2 typeInfoProvider;
        private readonly Guid ownerSystemTag;

        public DtmInteropInfoProviderFdt1FromFdt2(IDtmContainerFdt2 dtmContainer, Guid systemTag)
        {
            container = dtmContainer;
            ownerSystemTag = systemTag;
            // The cast throws InvalidCastException when the container's type info is not an FDT 2
            // provider, so construction fails early.
            typeInfoProvider = (ITypeInfoProviderFdt2)container.DtmDeviceTypeInfo;
        }

        #region IDtmActiveProtocolsService Members

        public IReadOnlyCollection<BusProtocol> ActiveProtocols
        {
            get => container.ActiveProtocols;
            set => container.ActiveProtocols = value;
        }

        public bool InitializeActiveProtocols()
        {
            // Returns false without touching the container.
            return false;
        }

        public void SetActiveProtocolsToDtm(IEnumerable<BusProtocol> activeProtocols)
        {
            container.SetActiveProtocolsToDtm(activeProtocols);
        }

        #endregion

        #region IDtmInteropInfoProviderFdt1 Members

        public Guid OwnerSystemTag => ownerSystemTag;
        /// <summary>
        /// Each read resolves the FDT 2 runtime factory from the container's IoC container and
        /// calls CreateDtmProxy again.
        /// </summary>
        public IDtmProxy DtmProxy => container.IocContainer.Resolve<IDtmRuntimeFactoryFdt2>(true).CreateDtmProxy(container, OwnerSystemTag);
        public ITypeInfoProvider TypeInfoProvider => typeInfoProvider;
        /// <summary>
        /// This is null when the FDT 2 type info is not a DeviceTypeInfo.
        /// </summary>
        public DeviceTypeInfo DeviceTypeInfo => typeInfoProvider.Fdt2TypeInfo as DeviceTypeInfo;
        public IReadOnlyCollection<BusProtocol> RequiredProtocols => typeInfoProvider.RequiredProtocols;

        public CommunicationChannelInfo ChannelInfo
        {
            get
            {
                // Channel information needs a running DTM; when the DTM exposes no channels the
                // result is null instead of an exception.
                if (!container.IsRunning)
                    throw new InvalidOperationException(RuntimeFrameResources.DtmInfoProviderInvalidOperationBehavior);

                return container.Dtm.Channels?.CommunicationChannelInfos;
            }
        }
        /// <summary>
        /// Unlike ChannelInfo, this reads container.Dtm without checking IsRunning.
        /// </summary>
        public bool SupportProcessData => container.Dtm.ProcessData != null;

        #endregion
    }
}
