// Stand-in for the FDT 2 common components: a progress window the frame shows for a DTM.
using System;

namespace Fdt.Frame.Ui
{
    public interface IProgressUi : IDisposable
    {
        void UpdateProgress(ProgressInfo progressInfo);
    }
}
