// Stand-in FDT 2 DTM: the reports (IReporting) of the stand-in device DTM.
using System;
using System.IO;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Reporting;

namespace SimDtmFdt2
{
    /// <summary>
    /// Report 1, "Parameter report": a text file with the DTM's parameters ("id=value" lines),
    /// written into the folder the frame names; the result is the file's path.
    /// </summary>
    public sealed class SimReporting : IReporting
    {
        public const int ParameterReportId = 1;

        private readonly SimDtm _dtm;

        public SimReporting(SimDtm dtm)
        {
            _dtm = dtm;
        }

        public ReportInfo Reports
        {
            get { return new ReportInfo { AvailableReports = new FdtList<ReportItem> { new ExecutableReport { ReportId = ParameterReportId, Label = "Parameter report" } } }; }
        }

        public IAsyncResult BeginGenerateReport(int type, Uri path, ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<string>.Start(
                operation =>
                {
                    if (type != ParameterReportId)
                    {
                        throw new FdtInvalidValueException("Unknown report " + type + ".");
                    }
                    var folder = path.IsAbsoluteUri ? path.LocalPath : path.OriginalString;
                    Directory.CreateDirectory(folder);
                    var file = Path.Combine(folder, "SimDtmFdt2-" + _dtm.DtmSystemTag.ToString("N") + ".txt");
                    File.WriteAllLines(file, new[] { "Parameter report " + _dtm.DtmSystemGuiLabel, "Address=" + _dtm.Data.Address }
                        .Concat(_dtm.Data.Ids.Select(id => id + "=" + _dtm.Data.Get(id))));
                    if (progressCallback != null)
                    {
                        progressCallback(new ProgressInfo(100), asyncState);
                    }
                    return file;
                },
                callback,
                asyncState);
        }

        public void CancelGenerateReport(IAsyncResult asyncResult)
        {
            SimAsyncResult<string>.Cancel(asyncResult);
        }

        public string EndGenerateReport(IAsyncResult asyncResult)
        {
            return SimAsyncResult<string>.End(asyncResult);
        }
    }
}
