using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Dtm.Network;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// Relays the network data interface to a remote object and forwards its two change events to
  /// local subscribers.
  /// </summary>
  internal class NetworkDataRemoteProxy : RemoteProxyBase, INetworkData
  {
    //@EventHandling: sync the add/remove operation at the event handling object
    private readonly object _eventHandlerLock = new Object();
    /// <summary>
    /// Both delegates are changed only under the event handler lock, so add and remove stay
    /// consistent with the keep-alive state.
    /// </summary>
    private AddressInfoChangedEventHandler _addressInfoChanged;
    private NetworkDataInfoChangedEventHandler _networkDataInfoChanged;

    public NetworkDataRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }

    /// <summary>
    /// Notifies if the <see cref = "AddressInfo"/> have been modified.
    /// </summary>
    event AddressInfoChangedEventHandler INetworkData.AddressInfoChanged
    {
      add
      {
        lock (_eventHandlerLock)
        {
          // Each subscription re-checks keep-alive, so the proxy stays alive while events can
          // arrive.
          _addressInfoChanged += value;
          CheckKeepAlive();
        }
      }
      remove
      {
        lock (_eventHandlerLock)
        {
          _addressInfoChanged -= value;
          // Collection is allowed only once this event has no handlers left; CheckAllowCollection
          // presumably also looks at the other event through EventsIsRegisted.
          if (null == _addressInfoChanged)
            CheckAllowCollection();
        }
      }
    }

    /// <summary>
    /// Notifies if the <see cref = "NetworkDataInfo"/> have been modified.
    /// </summary>
    event NetworkDataInfoChangedEventHandler INetworkData.NetworkDataInfoChanged
    {
      add
      {
        lock (_eventHandlerLock)
        {
          _networkDataInfoChanged += value;
          CheckKeepAlive();
        }
      }
      remove
      {
        lock (_eventHandlerLock)
        {
          _networkDataInfoChanged -= value;
          if (null == _networkDataInfoChanged)
            CheckAllowCollection();
        }
      }
    }

    /// <summary>
    /// Indicates the enabled protocols.
    /// </summary>
    FdtList<BusCategory> INetworkData.ActiveProtocols
    {
      get { return InvokePropertyGet<FdtList<BusCategory>>("ActiveProtocols"); }
      set { InvokePropertySet("ActiveProtocols", value); }
    }

    /// <summary>
    /// Gets bus specific address info for includes node.
    /// </summary>
    /// <param name="protocolId"> id of available protocols</param>
    /// <returns> <see cref="AddressInfo"/> for this device</returns>
    AddressInfo INetworkData.GetAddressInfo(Guid protocolId)
    {
      return InvokeSynchroneousMethod<AddressInfo, Guid>("GetAddressInfo", protocolId);
    }

    /// <summary>
    /// Sets bus specific address info for includes node.
    ///  Enabled protocols have been stored under ActiveProtocols.
    /// </summary>
    /// <param name="deviceAddresses">new value of <see cref="AddressInfo"/> for this device</param>
    void INetworkData.SetAddressInfo(AddressInfo deviceAddresses)
    {
      InvokeSynchroneousMethodVoid("SetAddressInfo", deviceAddresses);
    }

    /// <summary>
    /// Get Network data info
    /// </summary>
    NetworkDataInfo INetworkData.GetNetworkDataInfo(Guid protocolId)
    {
      return InvokeSynchroneousMethod<NetworkDataInfo, Guid>("GetNetworkDataInfo", protocolId);
    }

    /// <summary>
    /// Set Network data
    /// - Possibility to write the complete network data in one call
    /// - Write index configuration from project
    /// </summary>
    /// <param name="networkData"></param>
    void INetworkData.SetNetworkData(NetworkData networkData)
    {
      InvokeSynchroneousMethodVoid("SetNetworkData", networkData);
    }

    /// <summary>
    /// Maps a remote event name to its local delegate; an unknown name returns null and raises
    /// nothing.
    /// </summary>
    internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
    {
      MulticastDelegate evHdl;
      switch (eventName)
      {
        case "AddressInfoChanged":
          // The delegate field is copied once, so a concurrent unsubscribe cannot null it between
          // the check and the call.
          evHdl = _addressInfoChanged;
          break;
        case "NetworkDataInfoChanged":
          evHdl = _networkDataInfoChanged;
          break;
        default:
          return null;
      }
      return DoRaiseEvent(evHdl, parameters);
    }

	  /// <summary>
	  /// Reports whether any handler remains, so the base class can decide whether the proxy must
	  /// stay alive.
	  /// </summary>
	  protected override bool EventsIsRegisted()
    {
      return _addressInfoChanged != null ||
             _networkDataInfoChanged != null;
    }
  }
}
