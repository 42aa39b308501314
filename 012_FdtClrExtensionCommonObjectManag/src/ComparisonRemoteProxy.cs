/*
 * Forwards the two IComparison operations to a remote object using a Begin, Cancel and End
 * pattern. Instance data comparison sends the dataset to compare along with progress, completion
 * callback and state; device data comparison sends only those callbacks and state. Each End call
 * returns a ComparisonResult and, like Cancel, takes the IAsyncResult from the matching Begin.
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
        public ComparisonRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IAsyncResult IComparison.BeginInstanceDataCompare(IDataset datasetToCompare, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginInstanceDataCompare", datasetToCompare, progress, callback, asyncState);
        }

        void IComparison.CancelInstanceDataCompare(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelInstanceDataCompare", asyncResult);
        }

        ComparisonResult IComparison.EndInstanceDataCompare(IAsyncResult asyncResult)
        {
            // The base helper produces the ComparisonResult from the remote result.
            return InvokeEndAsyncMethod<ComparisonResult>("EndInstanceDataCompare", asyncResult);
        }

        IAsyncResult IComparison.BeginDeviceDataCompare(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The progress callback comes first here because this operation takes no input data.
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
