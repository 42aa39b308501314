// Stand-in for the FDT 2 common components: the frame validates a process image.
using System;
using Fdt.Dtm.ProcessImage;

namespace Fdt.Frame
{
    public interface IProcessImageValidation
    {
        IAsyncResult BeginValidateProcessImage(ProcessImageInfo processImageInfo, ProgressCallback progress, AsyncCallback callback, object asyncState);
        void CancelValidateProcessImage(IAsyncResult asyncResult);
        bool EndValidateProcessImage(IAsyncResult asyncResult);
    }
}
