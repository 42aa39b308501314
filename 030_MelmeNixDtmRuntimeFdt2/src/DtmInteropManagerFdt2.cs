using System;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Hands the DTMs, communication channels and type infos of a project to FDT 2 DTMs in their FDT 2 form, through
    /// the interop factory of the source FDT version: FDT 2 ones as they are (<see cref="DtmInteropFactoryFdt2From2"/>),
    /// FDT 1.2 ones through the FDT2-from-1 interop (MelmeNix.DtmInterop.Fdt2From1), which is loaded by name when its
    /// assembly is present. DTMs of other FDT versions are not handed to FDT 2 DTMs (their type info is null, adapting
    /// them throws NotSupportedException). An FDT 1.2 DTM's type info is its device type transformed by the interop.
    /// </summary>
    internal sealed class DtmInteropManagerFdt2 : BaseAspectsFdt2, IDtmInteropManagerFdt2
    {
        private readonly IDtmRuntimeProject mFrameProject;
        private const string Fdt2From1FactoryTypeName = "DtmInteropFactoryFdt2From1";
        private const string Fdt2From1AssemblyName = "MelmeNix.DtmInterop.Fdt2From1";

        private readonly IDtmInteropFactoryFdt2 mFromFdt2;
        private readonly IDtmInteropFactoryFdt2 mFromFdt1;

        public DtmInteropManagerFdt2(IBaseAspects aspects, IDtmRuntimeProject frameProject)
            : base(aspects)
        {
            mFrameProject = frameProject;
            mFromFdt2 = new DtmInteropFactoryFdt2From2();
            mFromFdt2.Initialize(this);
            try
            {
                mFromFdt1 = RuntimeFrameReflectionFactory.CreateRuntimeInstance<IDtmInteropFactoryFdt2>(Fdt2From1FactoryTypeName, Fdt2From1AssemblyName);
                mFromFdt1.Initialize(this);
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.Warning, "FDT2-from-1 interop not available: " + e.Message);
            }
        }

        public IDtmProxy GetFdt2Dtm(IDtmContainer dtmContainer, Guid ownerDtmSystemTag)
        {
            if (dtmContainer is IDtmContainerFdt2)
            {
                return mFromFdt2.Adapt(null, dtmContainer, ownerDtmSystemTag);
            }

            if (dtmContainer is IDtmContainerFdt1 && mFromFdt1 != null)
            {
                return mFromFdt1.Adapt(null, dtmContainer, ownerDtmSystemTag);
            }

            throw new NotSupportedException("Only FDT 2 DTMs are handed to FDT 2 DTMs (no interop factory for the DTM's FDT version).");
        }

        public ICommunicationChannelProxy GetFdt2Channel(ICommChannelContainer channelContainer, Guid ownerDtmSystemTag)
        {
            if (channelContainer is ICommChannelContainerFdt2)
            {
                return mFromFdt2.Adapt(channelContainer, ownerDtmSystemTag);
            }

            if (mFromFdt1 != null && mFrameProject?.RuntimeDtmList.GetFdtMajorVersion(GuidConverter.StringToGuid(channelContainer.DtmId)) == 1)
            {
                return mFromFdt1.Adapt(channelContainer, ownerDtmSystemTag);
            }

            throw new NotSupportedException("Only channels of FDT 2 DTMs are handed to FDT 2 DTMs (no interop factory for the channel's FDT version).");
        }

        public TypeInfo GetFdt2TypeInfo(Guid dtmSystemTag)
        {
            IDtmRuntimeListItem item = mFrameProject?.RuntimeDtmList[dtmSystemTag];
            var typeInfo = item?.DTMTypeInfo as ITypeInfoProviderFdt2;
            if (typeInfo == null && item != null && mFromFdt1 != null && mFrameProject.RuntimeDtmList.GetFdtMajorVersion(dtmSystemTag) == 1)
            {
                using (DtmContainerHolder holder = IocContainer.Resolve<IDtmContainerManager>(true).TryGetDtmContainer(dtmSystemTag))
                {
                    return holder == null ? null : mFromFdt1.GetTypeInfo(holder.DtmContainer);
                }
            }

            return typeInfo?.Fdt2TypeInfo;
        }
    }
}
