using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;
using Fdt.Frame.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  /// <summary>
  /// Encapsulates the <see cref="IProgressUi"/> interface as remote proxy. The proxy implements an Dispose() method which removes
  /// the internal stored object reference within our internal SingleObjectManager. Otherwise the CLR extension is not able to dispose
  /// the <see cref="IProgressUi"/> information.
  /// </summary>
  internal class ProgressUiRemoteProxy : RemoteProxyBase, IProgressUi, IDisposable
  {
    /// <summary>
    /// Calls are synchronous; UpdateProgress blocks until the remote call returns.
    /// </summary>
    public ProgressUiRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    { }

    /// <summary>
    /// Update progress information
    /// </summary>
    /// <param name="progressInfo">Update progress information</param>
    void IProgressUi.UpdateProgress(ProgressInfo progressInfo)
    {
      InvokeSynchroneousMethodVoid("UpdateProgress", progressInfo);
    }

    /// <summary>
    /// Dispose the <see cref="IProgressUi"/> remote proxy. This will remove the internal stored object reference of <see cref="IProgressUi"/>.
    /// </summary>
    void IDisposable.Dispose()
    {
      // Removes the stored object reference so the remote instance can be released; if Dispose is
      // skipped, the reference stays.
      DisposeRemoteProxy();
    }
  }
}
