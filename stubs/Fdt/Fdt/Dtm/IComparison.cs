// Stand-in for the FDT 2 common components: compares a DTM's data with a dataset or the device.
using System;
using Fdt.Dtm.Comparison;
using Fdt.Frame.Storage;

namespace Fdt.Dtm
{
    public interface IComparison
    {
        IAsyncResult BeginInstanceDataCompare(IDataset datasetToCompare, ProgressCallback progress, AsyncCallback callback, object asyncState);
        void CancelInstanceDataCompare(IAsyncResult asyncResult);
        ComparisonResult EndInstanceDataCompare(IAsyncResult asyncResult);
        IAsyncResult BeginDeviceDataCompare(ProgressCallback progress, AsyncCallback callback, object asyncState);
        void CancelDeviceDataCompare(IAsyncResult asyncResult);
        ComparisonResult EndDeviceDataCompare(IAsyncResult asyncResult);
    }
}
