/*
 * Declares one DTM's container on top of its lifetime state: its id, data, GUI label, device type
 * info, active protocols and communication channels. It also has three Referencer members for
 * client, task and DTM references, its proxy events, and calls to start the DTM, wait for start or
 * release, and log events.
 */
using Fdt.Dtm;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Data;
using System;
using System.Collections.Generic;

namespace MelmeNix.Runtime.FdtInterop
{
    internal interface IDtmContainer : IDtmLifeTime
    {
        string DtmId { get; }
        IDtmData DtmData { get; }
        string SystemGuiLabel { get; }
        TypeInfoProvider DtmDeviceTypeInfo { get; }
        IEnumerable<BusCategory> ActiveProtocols { get; set; }
        Fdt.FdtList<CommChannelInfo> CommChannelInfos { get; }
        Referencer ClientReferences { get; }
        Referencer TaskReferences { get; }
        Referencer DtmReferences { get; }
        DTMProxyEvents Events { get; }

        void StartDtm();
        bool WaitForStarted(bool isGettingParentForChild = false);
        bool WaitForReleased();
        void LogDtmEvent(LogEventTypeEnum eventType, String message, params Object[] parameters);
    }
}
