using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Dtm.ProcessImage;
using Fdt.Frame;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// validate the intermediate process image configuration
  /// </summary>
  internal class ProcessImageValidationRemoteProxy : RemoteProxyBase, IProcessImageValidation
  {
    /// <summary>
    /// Has no events, so there is no lock or keep-alive handling.
    /// </summary>
    public ProcessImageValidationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }

    /// <summary>
    /// Validates the intermediate process image configuration.
    /// </summary>
    /// <param name="processImageInfo">complete description of process image</param>
    /// <param name="progress">go <see cref="Fdt.ProgressCallback"/> for more information</param>
    /// <param name="callback">an optional asynchronous callback, to be called when the Operation is complete</param>
    /// <param name="asyncState">a user object, which can be used to distinguish multiple asynchronous calls</param>
    /// <returns>async result object</returns>
    IAsyncResult IProcessImageValidation.BeginValidateProcessImage(ProcessImageInfo processImageInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      // Progress, callback and state are kept locally.
      return InvokeBeginAsyncMethod("BeginValidateProcessImage", processImageInfo, progress, callback, asyncState);
    }

    /// <summary>
    /// The operation expires immediately.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void IProcessImageValidation.CancelValidateProcessImage(IAsyncResult asyncResult)
    {
      // Cancel takes the async result from BeginValidateProcessImage.
      InvokeCancelAsyncMethod("CancelValidateProcessImage", asyncResult);
    }

    /// <summary>
    /// Operation complete, checks result.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    /// <returns>async result object</returns>
    bool IProcessImageValidation.EndValidateProcessImage(IAsyncResult asyncResult)
    {
      // The bool is the validation outcome from the remote side.
      return InvokeEndAsyncMethod<bool>("EndValidateProcessImage", asyncResult);
    }
  }
}
