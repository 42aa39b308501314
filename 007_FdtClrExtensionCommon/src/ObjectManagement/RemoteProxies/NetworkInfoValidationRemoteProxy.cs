using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Dtm.Network;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// Validation runs as a Begin/Cancel/End async pattern; the same async result must be passed to
  /// Cancel and End.
  /// </summary>
  internal class NetworkInfoValidationRemoteProxy : RemoteProxyBase, Dtm.INetworkInfoValidation
  {
    public NetworkInfoValidationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }

    /// <summary>
    /// Validates network information before activation for the device.
    /// </summary>
    /// <param name="networkInfo">Network info, Enabled protocols has been stored under <see cref="NetworkInfo.Network"/></param>
    /// <param name="progress">Go <see cref="ProgressCallback"/> for more information</param>
    /// <param name="callback">Asynchronous callback.</param>
    /// <param name="asyncState">User data</param>
    /// <returns>Async Result.</returns>
    IAsyncResult Dtm.INetworkInfoValidation.BeginValidateNetworkInfo(NetworkDataInfo networkInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      // Progress, callback and state stay local and are not sent to the remote side.
      return InvokeBeginAsyncMethod("BeginValidateNetworkInfo", networkInfo, progress, callback, asyncState);
    }

    /// <summary>
    /// The operation expires immediately.
    /// </summary>
    void Dtm.INetworkInfoValidation.CancelValidateNetworkInfo(IAsyncResult asyncResult)
    {
      InvokeCancelAsyncMethod("CancelValidateNetworkInfo", asyncResult);
    }

    /// <summary>
    /// Operation complete, checks result.
    /// </summary>
    bool Dtm.INetworkInfoValidation.EndValidateNetworkInfo(IAsyncResult asyncResult)
    {
      // The bool returned is the validation outcome from the remote object.
      return InvokeEndAsyncMethod<bool>("EndValidateNetworkInfo", asyncResult);
    }
  }
}
