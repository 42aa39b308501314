/*
 * Abstract base for disposable remote proxies: its explicit IDisposable.Dispose calls
 * DisposeRemoteProxy from RemoteProxyBase, so derived proxies get that disposal without
 * implementing it themselves.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal abstract class RootRemoteProxy : RemoteProxyBase, IDisposable
  {
    protected RootRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDisposable
    void IDisposable.Dispose()
    {
      DisposeRemoteProxy();
    }
    #endregion
  }
}
