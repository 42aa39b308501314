using System;
using System.Collections.Generic;
using System.Globalization;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.FdtVersioning;
using Ralronex.Fdt100;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Picks the interop factory by the FDT version of the source: FDT 1.2 DTMs and channels are handed on as they are
    /// (<see cref="DtmInteropFactoryFdt1From1"/>), FDT 2 ones are adapted by the FDT1-from-2 interop
    /// (MelmeNix.DtmInterop.Fdt1From2), which is loaded by name when its assembly is present.
    /// </summary>
    internal class DtmInteropManagerFdt1 : BaseAspectsFdt1, IDtmInteropManagerFdt1
    {
        private const string Fdt1From2FactoryTypeName = "MelmeNix.DtmInterop.Fdt1From2.DtmInteropFactoryFdt1From2";
        private const string Fdt1From2AssemblyName = "MelmeNix.DtmInterop.Fdt1From2";

        private readonly Dictionary<int, IDtmInteropFactoryFdt1> factories = new Dictionary<int, IDtmInteropFactoryFdt1>();

        public DtmInteropManagerFdt1(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            AddFactory(new DtmInteropFactoryFdt1From1());
            try
            {
                AddFactory(RuntimeFrameReflectionFactory.CreateRuntimeInstance<IDtmInteropFactoryFdt1>(Fdt1From2FactoryTypeName, Fdt1From2AssemblyName));
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.Warning, "FDT1-from-2 interop not available: " + e.Message);
            }
        }

        public IDtm GetFdt1Dtm(IDtmContainer dtmContainer, Guid ownerDtmSystemTag)
        {
            if (dtmContainer == null)
            {
                throw new ArgumentNullException(nameof(dtmContainer));
            }

            return GetFactory(FdtVersions.GetMajor(dtmContainer)).Adapt(dtmContainer, ownerDtmSystemTag);
        }

        public IFdtCommunication GetFdt1Channel(ICommChannelContainer channelContainer, Guid ownerDtmSystemTag)
        {
            if (channelContainer == null)
            {
                // a DTM at the root goes online without a parent channel (DtmStateMachineFdt1.AttachCommNetwork)
                return null;
            }

            int sourceVersion = channelContainer is ICommChannelContainerFdt1 ? 1 : 2;
            return GetFactory(sourceVersion).Adapt(channelContainer, ownerDtmSystemTag);
        }

        private void AddFactory(IDtmInteropFactoryFdt1 factory)
        {
            factory.Initialize(this);
            factories[factory.SourceFdtVersion] = factory;
        }

        private IDtmInteropFactoryFdt1 GetFactory(int sourceFdtVersion)
        {
            IDtmInteropFactoryFdt1 factory;
            if (!factories.TryGetValue(sourceFdtVersion, out factory))
            {
                throw new FdtInteropException(this, string.Format(CultureInfo.InvariantCulture, "No interop of FDT version {0} DTMs to FDT 1.2.", sourceFdtVersion));
            }

            return factory;
        }
    }
}
