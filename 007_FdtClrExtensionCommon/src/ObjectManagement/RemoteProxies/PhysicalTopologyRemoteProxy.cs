using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Frame;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// Topology changes are forwarded asynchronously and take no progress callback, only an
  /// AsyncCallback and state.
  /// </summary>
  internal class PhysicalTopologyRemoteProxy : RemoteProxyBase, IPhysicalTopology
  {
    public PhysicalTopologyRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }
    
    /// <summary>
    /// adds a new connection to the list of connections for the passed topology node (device/port)
    /// </summary>
    /// <param name="newConnection">new physical connection</param>
    /// <returns>async result object</returns>
    IAsyncResult IPhysicalTopology.BeginAddConnection(Fdt.Frame.Connection newConnection, AsyncCallback callback, object asyncState)
    {
      // The callback and state are kept locally; only the connection is sent.
      return InvokeBeginAsyncMethod("BeginAddConnection", newConnection, callback, asyncState);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void IPhysicalTopology.EndAddConnection(IAsyncResult asyncResult)
    {
      InvokeEndAsyncMethodVoid("EndAddConnection", asyncResult);
    }

    /// <summary>
    /// Moves a connected sensor or actor to a different topology node
    /// </summary>
    /// <param name="oldConnection">the old connection to be moved</param>
    /// <param name="newConnection">the new connection at a different node</param>
    /// <returns>async result object</returns>
    IAsyncResult IPhysicalTopology.BeginMoveConnection(Connection oldConnection, Connection newConnection, AsyncCallback callback, object asyncState)
    {
      // Old and new connections are sent in this order, matching the remote signature.
      return InvokeBeginAsyncMethod("BeginMoveConnection", oldConnection, newConnection, callback, asyncState);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void IPhysicalTopology.EndMoveConnection(IAsyncResult asyncResult)
    {
      InvokeEndAsyncMethodVoid("EndMoveConnection", asyncResult);
    }

    /// <summary>
    /// removes an existing connection from the list of connections for the passed topology node (device/port)
    /// </summary>
    /// <param name="oldConnection">the old connection to be removed</param>
    /// <returns>async result object</returns>
    IAsyncResult IPhysicalTopology.BeginRemoveConnection(Connection oldConnection, AsyncCallback callback, object asyncState)
    {
      // The remove must be completed with EndRemoveConnection using the same async result.
      return InvokeBeginAsyncMethod("BeginRemoveConnection", oldConnection, callback, asyncState);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    void IPhysicalTopology.EndRemoveConnection(IAsyncResult asyncResult)
    {
      InvokeEndAsyncMethodVoid("EndRemoveConnection", asyncResult);
    }

    /// <summary>
    /// returns a list of connections for the passed topology node (device/port)
    /// </summary>
    /// <param name="device">the device node or port node</param>
    /// <returns>async result object</returns>
    IAsyncResult IPhysicalTopology.BeginGetConnections(TopologyNode device, AsyncCallback callback, object asyncState)
    {
      // The node may be a device or a port node.
      return InvokeBeginAsyncMethod("BeginGetConnections", device, callback, asyncState);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    /// <returns>async result object</returns>
    FdtList<Connection> IPhysicalTopology.EndGetConnections(IAsyncResult asyncResult)
    {
      // Returns the list of connections for the node passed to BeginGetConnections.
      return InvokeEndAsyncMethod<FdtList<Connection>>("EndGetConnections", asyncResult);
    }
  }
}
