using System;
using System.Collections.Generic;
using Fdt.Frame;
using MelmeNix.DtmRuntime.Data;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Starts, loads and finds the FDT 2 DTM containers of a project; it is also their shared environment.
    /// </summary>
    public interface IDtmContainerManagerFdt2 : IDtmContainerManagerBase, IDtmContainerEnvironmentFdt2, IDtmContainerFactory
    {
        DtmContainerHolder StartNewDtm(IDtmData dtmData, bool doRunSda = false);

        DtmContainerHolder CreateDtmFromImportData(IDtmData dtmData, Dictionary<TopologyNode, TopologyNode> importDataNodeMapping);

        void LoadDtmAndExecute(Guid dtmId, Action<IDtmContainerFdt2> action);

        FuncResult<TResult> LoadDtmAndExecute<TResult>(Guid dtmId, Func<IDtmContainerFdt2, TResult> callback);

        void TryGetDtmAndExecute(Guid dtmId, Action<IDtmContainerFdt2> action, Action actionIfNoDtm = null);
    }
}
