using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Dtm.IO;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// Relays process data calls and forwards ProcessDataChanged to local subscribers.
  /// </summary>
  internal class ProcessDataRemoteProxy : RemoteProxyBase, IProcessData
  {
    //@EventHandling: sync the add/remove operation at the event handling object
    private readonly object _eventHandlerLock = new Object();
    /// <summary>
    /// The handler is changed only under the event handler lock.
    /// </summary>
    private ProcessDataChangedEventHandler _processDataChanged;

    public ProcessDataRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }

    /// <summary>
    /// Data was received from the device outside of process data callback of an FDT_PD_Run.
    /// </summary>
    event ProcessDataChangedEventHandler IProcessData.ProcessDataChanged
    {
      add
      {
        lock (_eventHandlerLock)
        {
          _processDataChanged += value;
          // Subscribing keeps the proxy alive so remote change events keep arriving.
          CheckKeepAlive();
        }
      }
      remove
      {
        lock (_eventHandlerLock)
        {
          _processDataChanged -= value;
          // Collection is allowed again once the last handler is removed.
          if (null == _processDataChanged)
            CheckAllowCollection();
        }
      }
    }

    /// <summary>
    /// Start getting complete process data description async operation.
    /// </summary>
    /// <param name="protocolId">the protocol id</param>
    /// <param name="callback">an optional asynchronous callback, to be called when the Operation is complete</param>
    /// <param name="asyncState">a user object, which can be used to distinguish multiple asynchronous calls</param>
    /// <returns>async result object</returns>
    IAsyncResult IProcessData.BeginGetProcessData(Guid protocolId, AsyncCallback callback, object asyncState)
    {
      // Only the protocol id is sent; the callback and state stay local.
      return InvokeBeginAsyncMethod("BeginGetProcessData", protocolId, callback, asyncState);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// End getting the whole process data description.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    /// <returns>async result object</returns>
    ProcessDataInfo IProcessData.EndGetProcessData(IAsyncResult asyncResult)
    {
      return InvokeEndAsyncMethod<ProcessDataInfo>("EndGetProcessData", asyncResult);
    }

    /// <summary>
    /// Marks one signal for measured variable as available or not available.
    /// The measured variable signal is identified via process data id.
    /// e.g. :Input/OffDelay_B2
    /// </summary>
    /// <param name="protocolId">the protocol id</param>
    /// <param name="id">process data id</param>
    /// <param name="frameApplicationTag">tag for frame application</param>
    /// <param name="isLocked">false: Signal is available
    /// true: Signal is available but locked and therefore not usable.(Default:false)</param>
    void IProcessData.SetIOSignalInfo(Guid protocolId, string id, string frameApplicationTag, bool isLocked)
    {
      // Unlike IProcessImage.SetIOSignalInfo, this overload also carries the protocol id.
      InvokeSynchroneousMethodVoid("SetIOSignalInfo", protocolId, id, frameApplicationTag, isLocked);
    }

    /// <summary>
    /// An unknown event name returns null and invokes nothing.
    /// </summary>
    internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
    {
      MulticastDelegate evHdl;
      switch (eventName)
      {
        case "ProcessDataChanged":
          evHdl = _processDataChanged;
          break;
        default:
          return null;
      }
      return DoRaiseEvent(evHdl, parameters);
    }

    /// <summary>
    /// Tells the base class whether a subscriber still needs the proxy alive.
    /// </summary>
    protected override bool EventsIsRegisted()
    {
      return _processDataChanged != null;
    }
  }
}
