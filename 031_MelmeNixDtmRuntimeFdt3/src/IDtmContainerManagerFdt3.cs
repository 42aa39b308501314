/*
 * Declares how FDT 3 DTM containers are started, created from import data with a node ID mapping,
 * loaded and looked up by ID, each returning a DtmContainerHolder. It also declares helpers that
 * run a delegate against a container.
 */
using System;
using System.Collections.Generic;
using Fdt.Frame;
using MelmeNix.DtmRuntime.Data;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Starts, loads and finds the FDT 3 DTM containers of a project.
    /// </summary>
    public interface IDtmContainerManagerFdt3 : IDtmContainerManagerBase
    {
        DtmContainerHolder StartNewDtm(IDtmData dtmData, bool skipChecks = false);

        DtmContainerHolder CreateDtmFromImportData(IDtmData dtmData, Dictionary<TopologyNode, TopologyNode> idMapping);

        DtmContainerHolder LoadDtm(Guid dtmInstanceId);

        DtmContainerHolder TryGetDtmContainer(Guid dtmInstanceId);

        void LoadDtmAndExecute(Guid dtmId, Action<IDtmContainerFdt3> action);

        FuncResult<TResult> LoadDtmAndExecute<TResult>(Guid dtmId, Func<IDtmContainerFdt3, TResult> func);

        /// <summary>
        /// The fallback action is optional and defaults to null.
        /// </summary>
        void TryGetDtmAndExecute(Guid dtmId, Action<IDtmContainerFdt3> action, Action fallBackAction = null);
    }
}
