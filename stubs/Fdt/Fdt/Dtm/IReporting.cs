// Stand-in for the FDT 2 common components: report generation of a DTM.
using System;

namespace Fdt.Dtm
{
    public interface IReporting
    {
        IAsyncResult BeginGenerateReport(int type, Uri path, ProgressCallback progressCallback, AsyncCallback callback, object asyncState);
        void CancelGenerateReport(IAsyncResult asyncResult);
        string EndGenerateReport(IAsyncResult asyncResult);

        Fdt.Dtm.Reporting.ReportInfo Reports { get; }
    }
}
