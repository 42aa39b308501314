using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Dtm.ProcessImage;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// Relays the process image interface and its ProcessImageChanged event.
  /// </summary>
  internal class ProcessImageRemoteProxy : RemoteProxyBase, IProcessImage
  {
    //@EventHandling: sync the add/remove operation at the event handling object
    private readonly object _eventHandlerLock = new Object();
    /// <summary>
    /// The handler is changed only under the event handler lock.
    /// </summary>
    private ProcessImageChangedEventHandler _processImageChanged;

    public ProcessImageRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }
    
    /// <summary>
    /// Notify if the <see cref = "ProcessImageInfo"/> has been modified on gateway.
    /// </summary>
    event ProcessImageChangedEventHandler IProcessImage.ProcessImageChanged
    {
      add
      {
        lock (_eventHandlerLock)
        {
          _processImageChanged += value;
          // Subscribing keeps the proxy alive so remote change events keep arriving.
          CheckKeepAlive();
        }
      }
      remove
      {
        lock (_eventHandlerLock)
        {
          _processImageChanged -= value;
          // Collection is allowed again once the last handler is removed.
          if (null == _processImageChanged)
            CheckAllowCollection();
        }
      }
    }

    /// <summary>
    /// Holds information about the available bus masters.
    /// </summary>
    FdtList<BusMasterInfo> IProcessImage.BusMasterInfo
    {
      // Every property read and write is a separate remote call; nothing is cached here.
      get {return InvokePropertyGet<FdtList<BusMasterInfo>>("BusMasterInfo"); }
      set {InvokePropertySet("BusMasterInfo", value); }
    }

    /// <summary>
    /// Start reading the process image information.
    /// </summary>
    /// <param name="masterId">bus master id</param>
    /// <param name="progress">go <see cref="ProgressCallback"/> for more information</param>
    /// <param name="callback">an optional asynchronous callback, to be called when the Operation is complete</param>
    /// <param name="asyncState">a user object, which can be used to distinguish multiple asynchronous calls</param>
    /// <returns>async result object</returns>
    IAsyncResult IProcessImage.BeginGetProcessImageInfo(string masterId, ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      // The progress callback stays local, so progress reports are delivered in this process.
      return InvokeBeginAsyncMethod("BeginGetProcessImageInfo", masterId, progress, callback, asyncState);
    }

    /// <summary>
    /// Will stop the current operation.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void IProcessImage.CancelGetProcessImageInfo(IAsyncResult asyncResult)
    {
      // Cancel only applies to Get; Set has no cancel method.
      InvokeCancelAsyncMethod("CancelGetProcessImageInfo", asyncResult);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// Reads the process image model from a device
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    /// <returns>async result object</returns>
    ProcessImageInfo IProcessImage.EndGetProcessImageInfo(IAsyncResult asyncResult)
    {
      return InvokeEndAsyncMethod<ProcessImageInfo>("EndGetProcessImageInfo", asyncResult);
    }

    /// <summary>
    /// Start writing the process image information.
    /// </summary>
    /// <param name="masterId">bus master id</param>
    /// <param name="processImageDescription">complete description of process image</param>
    /// <param name="progress">go <see cref="ProgressCallback"/> for more information</param>
    /// <param name="callback">an optional asynchronous callback, to be called when the Operation is complete</param>
    /// <param name="asyncState">a user object, which can be used to distinguish multiple asynchronous calls</param>
    /// <returns>async result object</returns>
    IAsyncResult IProcessImage.BeginSetProcessImageInfo(string masterId, ProcessImageInfo processImageDescription, ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      // Arguments are sent in declared order, master id first, then the description.
      return InvokeBeginAsyncMethod("BeginSetProcessImageInfo", masterId, processImageDescription, progress, callback, asyncState);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// Sets the process image information to the device.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void IProcessImage.EndSetProcessImageInfo(IAsyncResult asyncResult)
    {
      InvokeEndAsyncMethodVoid("EndSetProcessImageInfo", asyncResult);
    }

    /// <summary>
    /// Marks one signal for measured variable as available or not available.
    /// The measured variable signal is identified via process data id.
    /// e.g. :Input/OffDelay_B2
    /// </summary>
    /// <param name="id">process data id</param>
    /// <param name="frameApplicationTag">tag for frame application</param>
    /// <param name="isLocked">false: Signal is available
    /// true: Signal is available but locked and therefore not usable.(Default:false)</param>
    void IProcessImage.SetIOSignalInfo(string id, string frameApplicationTag, bool isLocked)
    {
      // Unlike IProcessData.SetIOSignalInfo, this overload carries no protocol id.
      InvokeSynchroneousMethodVoid("SetIOSignalInfo", id, frameApplicationTag, isLocked);
    }

    /// <summary>
    /// Only ProcessImageChanged is known; any other event name returns null.
    /// </summary>
    internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
    {
      MulticastDelegate evHdl;
      switch (eventName)
      {
        case "ProcessImageChanged":
          evHdl = _processImageChanged;
          break;
        default:
          return null;
      }
      return DoRaiseEvent(evHdl, parameters);
    }

    /// <summary>
    /// True while a handler is attached, which keeps the proxy from being collected.
    /// </summary>
    protected override bool EventsIsRegisted()
    {
      return _processImageChanged != null;
    }
  }
}
