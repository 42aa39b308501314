using System.Globalization;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Reporting;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    /// <summary>
    /// The part of the container that keeps the DTM's functions and reports and ends a command function (the file
    /// with these members is not in this repository; written as the former copy in 023's Fdt2DtmContainer has them).
    /// </summary>
    internal partial class DtmContainerFdt2
    {
        /// <summary>The function info last read from the DTM (cached).</summary>
        private FunctionInfo _functionInfo;

        /// <summary>The reports last read from the DTM (cached).</summary>
        private ReportInfo _availableReports;

        /// <summary>
        /// A command function has ended: the DTM is no longer busy, and the end is reported with the system tag and the
        /// function id as invariant strings.
        /// </summary>
        private void FunctionExecuted(int functionId, bool succeed, FunctionResult result)
        {
            SetDtmBusyState(false);
            Events.OnDtmFunctionFinished(this, GuidConverter.GuidToString(SystemTag), functionId.ToString(CultureInfo.InvariantCulture), succeed, result);
        }
    }
}
