/*
 * Function and GUI side of a DTM proxy: it exposes the DTM's function tree, default function and
 * reports, and lets callers run functions, open or close GUIs and fetch a report.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Reporting;
using ApplicationId = Fdt.Dtm.Functions.ApplicationId;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Function and user interface related operations of a DTM proxy.
    /// </summary>
    public interface IProxyBaseFunctions
    {
        FunctionInfo DTMFunctions { get; }
        string DefaultFunctionId { get; }
        ReportInfo AvailableReports { get; }
        bool HideIdentificationAreaOnUiFunctions { get; set; }
        bool ExecuteDefaultFunction();
        /// <summary>
        /// The three OpenGUI overloads take modality alone, an application ID alone, or both.
        /// </summary>
        bool OpenGUI(bool modal);
        bool OpenGUI(ApplicationId applicationId);
        bool OpenGUI(ApplicationId applicationId, bool modal);
        void CloseAllGUIs();
        /// <summary>
        /// Returns a GUID for the executed function item.
        /// </summary>
        Guid ExecuteFunction(FunctionItem functionItem);
        void ExecuteCommandFunction(ExecutableFunction commandFunction, FdtList<FunctionArgument> functionArguments);
        string GetReport(int reportId, Uri directoryPath);
    }
}
