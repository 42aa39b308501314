// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - the reports (IReporting) of the device.
using System;
using System.IO;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Reporting;

namespace SimDtmFdt3
{
    /// <summary>
    /// Report 1, "Parameter report": a text file with the device's parameters ("name=value" lines) from the DTM's
    /// parameter store, written into the folder the frame names; the result is the file's path.
    /// </summary>
    public sealed class SimReporting : IReporting
    {
        public const int ParameterReportId = 1;

        private readonly SimDtm dtm;

        public SimReporting(SimDtm dtm)
        {
            this.dtm = dtm;
        }

        public ReportInfo Reports => new ReportInfo { AvailableReports = new FdtList<ReportItem> { new ExecutableReport { ReportId = ParameterReportId, Label = "Parameter report" } } };

        public IAsyncResult BeginGenerateReport(int type, Uri path, ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(operation =>
            {
                if (type != ParameterReportId)
                {
                    throw new FdtInvalidValueException("Unknown report " + type + ".");
                }

                string folder = path.IsAbsoluteUri ? path.LocalPath : path.OriginalString;
                Directory.CreateDirectory(folder);
                string file = Path.Combine(folder, SimDtmFdt3Ids.DtmName + "-" + dtm.DtmSystemTag.ToString("N") + ".txt");
                File.WriteAllLines(file, new[] { "Parameter report " + dtm.DtmSystemGuiLabel }
                    .Concat(dtm.ParameterStore.GetAll().OrderBy(p => p.Key, StringComparer.Ordinal).Select(p => p.Key + "=" + p.Value)));
                progressCallback?.Invoke(new ProgressInfo(100), asyncState);
                return file;
            }, callback, asyncState);
        }

        public void CancelGenerateReport(IAsyncResult asyncResult)
        {
            (asyncResult as SimAsyncResult)?.Cancel();
        }

        public string EndGenerateReport(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<string>(asyncResult);
        }
    }
}
