using System;
using System.Collections.Generic;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Frame;
using MelmeNix.Runtime;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>
    /// What the FDT 1.2 view of a DTM of another FDT version reads from that DTM (<see cref="InteropDtmFdt1"/>).
    /// </summary>
    public interface IDtmInteropInfoProviderFdt1
    {
        /// <summary>The DTM the interop DTM is created for (the FDT 1.2 parent or child that uses it).</summary>
        Guid OwnerSystemTag { get; }

        IDtmProxy DtmProxy { get; }

        ITypeInfoProvider TypeInfoProvider { get; }

        DeviceTypeInfo DeviceTypeInfo { get; }

        IReadOnlyCollection<BusProtocol> RequiredProtocols { get; }

        CommunicationChannelInfo ChannelInfo { get; }

        bool SupportProcessData { get; }
    }
}
