/*
 * Maps the two asynchronous comparisons of IComparison onto remote Begin, Cancel and End calls
 * through the base class's async helpers: one compares instance data against a given dataset, the
 * other compares device data. Both End methods ask for a ComparisonResult, and each Cancel or End
 * call takes the IAsyncResult from the matching Begin.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm;
using Fdt.Dtm.Comparison;
using Fdt.Frame.Storage;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class ComparisonRemoteProxy : RemoteProxyBase, IComparison
    {
        public ComparisonRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IAsyncResult IComparison.BeginInstanceDataCompare(IDataset datasetToCompare, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The dataset to compare is sent as an ordinary argument ahead of the progress
            // delegate, callback and state.
            return InvokeBeginAsyncMethod("BeginInstanceDataCompare", datasetToCompare, progress, callback, asyncState);
        }

        void IComparison.CancelInstanceDataCompare(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelInstanceDataCompare", asyncResult);
        }

        ComparisonResult IComparison.EndInstanceDataCompare(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<ComparisonResult>("EndInstanceDataCompare", asyncResult);
        }

        IAsyncResult IComparison.BeginDeviceDataCompare(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The device comparison takes no data argument, so only the progress delegate,
            // callback and state are sent.
            return InvokeBeginAsyncMethod("BeginDeviceDataCompare", progress, callback, asyncState);
        }

        void IComparison.CancelDeviceDataCompare(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelDeviceDataCompare", asyncResult);
        }

        ComparisonResult IComparison.EndDeviceDataCompare(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<ComparisonResult>("EndDeviceDataCompare", asyncResult);
        }
    }
}
