using System;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Hands the DTMs, communication channels and type infos of a project to FDT 3 DTMs in their FDT 3 form, through
    /// the interop factory of the source FDT version. Only the FDT 3 from FDT 3 factory
    /// (DtmInteropFactoryFdt3From3) is there: DTMs of other FDT versions are not handed to FDT 3 DTMs (their type
    /// info is null, adapting them throws NotSupportedException).
    /// </summary>
    internal sealed class DtmInteropManagerFdt3 : BaseAspectsFdt3, IDtmInteropManagerFdt3
    {
        private readonly IDtmRuntimeProject mFrameProject;
        private readonly IDtmInteropFactoryFdt3 mFromFdt3;

        public DtmInteropManagerFdt3(IBaseAspects aspects, IDtmRuntimeProject frameProject)
            : base(aspects)
        {
            mFrameProject = frameProject;
            mFromFdt3 = new DtmInteropFactoryFdt3From3();
            mFromFdt3.Initialize(this);
        }

        public IDtmProxy GetFdt3Dtm(IDtmContainer dtmContainer, Guid ownerDtmSystemTag)
        {
            if (dtmContainer is IDtmContainerFdt3)
            {
                return mFromFdt3.Adapt(dtmContainer, ownerDtmSystemTag);
            }

            throw new NotSupportedException("Only FDT 3 DTMs are handed to FDT 3 DTMs (no interop factory for the DTM's FDT version).");
        }

        public ICommunicationChannelProxy GetFdt3Channel(ICommChannelContainer channelContainer, Guid ownerDtmSystemTag)
        {
            if (channelContainer is ICommChannelContainerFdt3)
            {
                return mFromFdt3.Adapt(channelContainer, ownerDtmSystemTag);
            }

            throw new NotSupportedException("Only channels of FDT 3 DTMs are handed to FDT 3 DTMs (no interop factory for the channel's FDT version).");
        }

        public TypeInfo GetFdt3TypeInfo(Guid dtmSystemTag)
        {
            IDtmRuntimeListItem item = mFrameProject?.RuntimeDtmList[dtmSystemTag];
            ITypeInfoProvider typeInfo = item?.DTMTypeInfo;
            return typeInfo is ITypeInfoProviderFdt3 ? mFromFdt3.GetTypeInfo(typeInfo) : null;
        }
    }
}
