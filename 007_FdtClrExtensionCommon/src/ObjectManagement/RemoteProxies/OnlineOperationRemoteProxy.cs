using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// Relays online read, write and status operations and forwards the device status change event.
  /// </summary>
  internal class OnlineOperationRemoteProxy : RemoteProxyBase, Dtm.IOnlineOperation
  {
    //@EventHandling: sync the add/remove operation at the event handling object
    private readonly object _eventHandlerLock = new Object();
    /// <summary>
    /// The handler is changed only under the event handler lock, so keep-alive and collection
    /// checks see a consistent value.
    /// </summary>
    private Dtm.DeviceStatusChangedEventHandler _deviceStatusChanged;

    public OnlineOperationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }

    /// <summary>
    /// Notifies about the device status after accomplish external triggered action.
    /// </summary>
    event Dtm.DeviceStatusChangedEventHandler Dtm.IOnlineOperation.DeviceStatusChanged
    {
      add
      {
        lock (_eventHandlerLock)
        {
          _deviceStatusChanged += value;
          // Subscribing keeps the proxy alive so remote events can still reach this handler.
          CheckKeepAlive();
        }
      }
      remove
      {
        lock (_eventHandlerLock)
        {
          _deviceStatusChanged -= value;
          // Collection is allowed again only after the last handler is removed.
          if (null == _deviceStatusChanged)
            CheckAllowCollection();
        }
      }
    }

    /// <summary>
    /// Get supported transfer operations by the protocol.
    /// </summary>
    Dtm.SupportedTransfer Dtm.IOnlineOperation.SupportedTransfers
    {
      // Read-only; there is no setter, so transfer support cannot be changed through the proxy.
      get {return InvokePropertyGet<Dtm.SupportedTransfer>("SupportedTransfers"); }
    }

    /// <summary>
    /// Start reading all online parameters of the device.
    /// </summary>
    /// <param name="progress">go <see cref="ProgressCallback"/> for more information</param>
    /// <param name="callback">an optional asynchronous callback, to be called when the Operation is complete</param>
    /// <param name="asyncState">a user object, which can be used to distinguish multiple asynchronous calls</param>
    /// <returns>async result object</returns>
    IAsyncResult Dtm.IOnlineOperation.BeginReadDataFromDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      // Progress and callback stay in this process; only the call itself is forwarded.
      return InvokeBeginAsyncMethod("BeginReadDataFromDevice", progress, callback, asyncState);
    }

    /// <summary>
    /// Will stop the current operation.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void Dtm.IOnlineOperation.CancelReadDataFromDevice(IAsyncResult asyncResult)
    {
      InvokeCancelAsyncMethod("CancelReadDataFromDevice", asyncResult);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void Dtm.IOnlineOperation.EndReadDataFromDevice(IAsyncResult asyncResult)
    {
      // End returns nothing, but presumably rethrows any remote failure of the read, so it should
      // always be called.
      InvokeEndAsyncMethodVoid("EndReadDataFromDevice", asyncResult);
    }

    /// <summary>
    /// Start writing to the device.
    /// </summary>
    /// <param name="progress">go <see cref="ProgressCallback"/> for more information</param>
    /// <param name="callback">an optional asynchronous callback, to be called when the Operation is complete</param>
    /// <param name="asyncState">a user object, which can be used to distinguish multiple asynchronous calls</param>
    /// <returns>async result object</returns>
    IAsyncResult Dtm.IOnlineOperation.BeginWriteDataToDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      return InvokeBeginAsyncMethod("BeginWriteDataToDevice", progress, callback, asyncState);
    }

    /// <summary>
    /// Will stop the current operation.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void Dtm.IOnlineOperation.CancelWriteDataToDevice(IAsyncResult asyncResult)
    {
      InvokeCancelAsyncMethod("CancelWriteDataToDevice", asyncResult);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void Dtm.IOnlineOperation.EndWriteDataToDevice(IAsyncResult asyncResult)
    {
      InvokeEndAsyncMethodVoid("EndWriteDataToDevice", asyncResult);
    }

    /// <summary>
    /// Start reading device status async operation.
    /// </summary>
    /// <param name="progress">go <see cref="ProgressCallback"/> for more information</param>
    /// <param name="callback">an optional asynchronous callback, to be called when the Operation is complete</param>
    /// <param name="asyncState">a user object, which can be used to distinguish multiple asynchronous calls</param>
    /// <returns>async result object</returns>
    IAsyncResult Dtm.IOnlineOperation.BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      return InvokeBeginAsyncMethod("BeginReadDeviceStatus", progress, callback, asyncState);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// Read the device status from the device.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    /// <returns>async result object</returns>
    Dtm.DeviceStatus Dtm.IOnlineOperation.EndReadDeviceStatus(IAsyncResult asyncResult)
    {
      // Returns the status read by this operation; it is separate from the DeviceStatusChanged
      // event.
      return InvokeEndAsyncMethod<Dtm.DeviceStatus>("EndReadDeviceStatus", asyncResult);
    }

    /// <summary>
    /// Only DeviceStatusChanged is known; any other event name returns null.
    /// </summary>
    internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
    {
      MulticastDelegate evHdl;
      switch (eventName)
      {
        case "DeviceStatusChanged":
          evHdl = _deviceStatusChanged;
          break;
        default:
          return null;
      }
      return DoRaiseEvent(evHdl, parameters);
    }
    
    /// <summary>
    /// True while a status handler is attached, which keeps the proxy from being collected.
    /// </summary>
    protected override bool EventsIsRegisted()
    {
      return _deviceStatusChanged != null;
    }
  }
}
