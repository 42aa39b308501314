/*
 * Proxies remote device data. Reads, writes and data info queries are forwarded as Begin, Cancel
 * and End asynchronous calls. The two change events are kept as local delegates and are raised by
 * name through RaiseEvent. Adding a handler calls CheckKeepAlive, and removing the last handler of
 * an event calls CheckAllowCollection, while EventsIsRegisted reports whether any handler remains.
 * One lock serializes handler changes for both events.
 */
using System;
using Fdt.Dtm.DataAccess;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DeviceDataRemoteProxy : RemoteProxyBase, IDeviceData
  {
    public DeviceDataRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    /// <summary>
    /// Guards both event delegate fields together, so each addition or removal and its keep-alive
    /// or collection check happen as one step.
    /// </summary>
    private readonly object _eventHandlerLock = new object();
    private DataInfoChangedEventHandler _dataInfoChanged = null;
    private ModifiedInDeviceChangedEventHandler _modifiedInDeviceChanged = null;

    #region Implementation of IDeviceData
    event DataInfoChangedEventHandler IData.DataInfoChanged
    {
      add
      {
        lock (_eventHandlerLock)
        {
          // CheckKeepAlive is called on every add, not only the first, while the lock is still
          // held.
          _dataInfoChanged += value;
          CheckKeepAlive();
        }
      }
      remove
      {
        lock (_eventHandlerLock)
        {
          _dataInfoChanged -= value;
          if (_dataInfoChanged == null)
          {
            // Runs only when this event's handler list becomes empty; the other event may still
            // have handlers, which EventsIsRegisted reflects.
            CheckAllowCollection();
          }
        }
      }
    }

    event ModifiedInDeviceChangedEventHandler IDeviceData.ModifiedInDeviceChanged
    {
      add
      {
        lock (_eventHandlerLock)
        {
          _modifiedInDeviceChanged += value;
          CheckKeepAlive();
        }
      }
      remove
      {
        lock (_eventHandlerLock)
        {
          _modifiedInDeviceChanged -= value;
          if (_modifiedInDeviceChanged == null)
          {
            CheckAllowCollection();
          }
        }
      }
    }

    ModificationInDevice IDeviceData.ModifiedInDevice
    {
      get { return InvokePropertyGet<ModificationInDevice>("ModifiedInDevice"); }
    }

    IAsyncResult IData.BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      return InvokeBeginAsyncMethod("BeginGetDataInfo", progress, callback, asyncState);
    }

    void IData.CancelGetDataInfo(IAsyncResult asyncResult)
    {
      InvokeCancelAsyncMethod("CancelGetDataInfo", asyncResult);
    }

    DataInfo IData.EndGetDataInfo(IAsyncResult asyncResult)
    {
      return InvokeEndAsyncMethod<DataInfo>("EndGetDataInfo", asyncResult);
    }

    IAsyncResult IData.BeginRead(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
    {
      // The first generic argument is the progress payload type and the second is the request list
      // type; EndRead returns the same FdtList of ResponseInfo.
      return InvokeBeginAsyncMethod<FdtList<ResponseInfo>, FdtList<ReadRequest>>("BeginRead", readRequests, progress, callback, asyncState);
    }

    void IData.CancelRead(IAsyncResult asyncResult)
    {
      InvokeCancelAsyncMethod("CancelRead", asyncResult);
    }

    FdtList<ResponseInfo> IData.EndRead(IAsyncResult asyncResult)
    {
      return InvokeEndAsyncMethod<FdtList<ResponseInfo>>("EndRead", asyncResult);
    }

    IAsyncResult IData.BeginWrite(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
    {
      return InvokeBeginAsyncMethod<FdtList<ResponseInfo>, FdtList<WriteRequest>>("BeginWrite", writeRequests, progress, callback, asyncState);
    }

    void IData.CancelWrite(IAsyncResult asyncResult)
    {
      InvokeCancelAsyncMethod("CancelWrite", asyncResult);
    }

    FdtList<ResponseInfo> IData.EndWrite(IAsyncResult asyncResult)
    {
      return InvokeEndAsyncMethod<FdtList<ResponseInfo>>("EndWrite", asyncResult);
    }
    #endregion

    #region Internal
    internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
    {
      // Dispatches by event name; the chosen delegate field is copied to a local, and because
      // delegates are immutable, handlers added or removed after the switch do not change this
      // raise.
      MulticastDelegate eventHandler;
      switch (eventName)
      {
        case "DataInfoChanged":
          eventHandler = _dataInfoChanged;
          break;
        case "ModifiedInDeviceChanged":
          eventHandler = _modifiedInDeviceChanged;
          break;
        // An unknown event name returns null without invoking anything.
        default:
          return null;
      }
      return DoRaiseEvent(eventHandler, parameters);
    }

    protected override bool EventsIsRegisted()
    {
      // True while either event has at least one handler; for example, one ModifiedInDeviceChanged
      // handler and none for DataInfoChanged still gives true.
      return _dataInfoChanged != null || _modifiedInDeviceChanged != null;
    }
    #endregion
  }
}
