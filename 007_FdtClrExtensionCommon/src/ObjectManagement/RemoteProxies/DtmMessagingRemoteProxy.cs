/*
 * Forwards DTM message exchange to a remote object. A batch of request messages is sent with
 * BeginSendMessages, can be cancelled with CancelSendMessages and is finished with
 * EndSendMessages, which returns the response list. The Cancel and End calls take the IAsyncResult
 * from the Begin call, and the private message types are read as a remote property.
 */
using Fdt.Dtm;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DtmMessagingRemoteProxy : RemoteProxyBase, IDtmMessaging
  {
    public DtmMessagingRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDtmMessaging
    DtmMessageTypes IDtmMessaging.PrivateMessageTypes
    {
      get { return InvokePropertyGet<DtmMessageTypes>("PrivateMessageTypes"); }
    }

    System.IAsyncResult IDtmMessaging.BeginSendMessages(Fdt.FdtList<Fdt.Dtm.DtmRequestMessage> requests, Fdt.ProgressCallback<Fdt.FdtList<Fdt.Dtm.DtmResponseMessage>> progress, System.AsyncCallback callback, object asyncState)
    {
      // The generic arguments give the progress payload type, the response list, first and then
      // the request list type.
      return InvokeBeginAsyncMethod<FdtList<DtmResponseMessage>, FdtList<DtmRequestMessage>>(
        "BeginSendMessages", requests, progress, callback, asyncState);
    }

    void IDtmMessaging.CancelSendMessages(System.IAsyncResult asyncResult)
    {
      InvokeCancelAsyncMethod("CancelSendMessages", asyncResult);
    }

    FdtList<DtmResponseMessage> IDtmMessaging.EndSendMessages(System.IAsyncResult asyncResult)
    {
      return InvokeEndAsyncMethod<FdtList<DtmResponseMessage>>("EndSendMessages", asyncResult);
    }
    #endregion
  }
}
