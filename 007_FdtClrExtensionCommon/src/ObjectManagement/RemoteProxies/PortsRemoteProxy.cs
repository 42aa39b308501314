using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Dtm.Network;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// Forwards the port query; there are no events, so the proxy needs no keep-alive handling.
  /// </summary>
  internal class PortsRemoteProxy : RemoteProxyBase, IPorts
  {
    public PortsRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }

    /// <summary>
    /// Start reading port information.
    /// </summary>
    /// <param name="callback">an optional asynchronous callback, to be called when the Operation is complete</param>
    /// <param name="asyncState">a user object, which can be used to distinguish multiple asynchronous calls</param>
    /// <returns>async result object</returns>
    IAsyncResult IPorts.BeginGetPortInfo(AsyncCallback callback, object asyncState)
    {
      // No arguments besides the callback and state are sent.
      return InvokeBeginAsyncMethod("BeginGetPortInfo", callback, asyncState);
    }

    /// <summary>
    /// Complete the async operation, check for results.
    /// Reads information about port from a device
    /// </summary>
    /// <param name="asyncResult">async operation object</param>
    /// <returns>async result object</returns>
    PortInfo IPorts.EndGetPortInfo(IAsyncResult asyncResult)
    {
      // Returns port info from the remote object for the matching Begin call.
      return InvokeEndAsyncMethod<PortInfo>("EndGetPortInfo", asyncResult);
    }
  }
}
