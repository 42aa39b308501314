/*
 * Declares the manager that starts DTM containers and finds them by system tag, reports how many
 * are starting, running or releasing, and exposes the DTM proxy events.
 */
namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    using MelmeNix.Runtime.Data;
    using MelmeNix.Runtime.FdtInterop;
    using System;
    using System.Collections.ObjectModel;

    internal interface IDtmLifeTimeManager
    {
        int StartingDtmCount { get; }
        int RunningDtmCount { get; }
        int ReleasingDtmCount { get; }
        bool HasRunningDtm { get; }
        DTMProxyEvents DtmEvents { get; }
        DtmContainerHolder StartDtm(StartDtmContainerArgs args);

        DtmContainerHolder TryGetDtm(Guid systemTag);

        bool IsDtmActive(Guid systemTag);

        ReadOnlyCollection<IDtmContainer> CloneDtmContainerList();
    }
}
