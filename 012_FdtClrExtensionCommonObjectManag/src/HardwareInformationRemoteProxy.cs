/*
 * Implements IHardwareInformation as a Begin, optional Cancel, End sequence, each step calling a
 * RemoteProxyBase helper with the member name; Cancel and End take the IAsyncResult returned by
 * BeginHardwareScan.
 */
using System;
using Fdt.Dtm;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class HardwareInformationRemoteProxy : RemoteProxyBase, IHardwareInformation
    {
        #region Constructor

        public HardwareInformationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region IHardwareInformation Public Methods

        IAsyncResult IHardwareInformation.BeginHardwareScan(Guid protocolId, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // Guid is the only request type argument; the progress callback is the non-generic
            // ProgressCallback, so no progress payload type is given.
            return InvokeBeginAsyncMethod<Guid>("BeginHardwareScan", protocolId, progress, callback, asyncState);
        }
        void IHardwareInformation.CancelHardwareScan(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelHardwareScan", asyncResult);
        }
        DeviceScanInfo IHardwareInformation.EndHardwareScan(IAsyncResult asyncResult)
        {
            // The scan result comes back typed as DeviceScanInfo.
            return InvokeEndAsyncMethod<DeviceScanInfo>("EndHardwareScan", asyncResult);
        }

        #endregion
    }
}
