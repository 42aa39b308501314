/*
 * Proxies role-restricted access to a DTM. The device, instance, network and process data facets,
 * comparison and reporting are read as remote properties. This is a narrower set than the DTM
 * proxy offers, with no hardware information, ports or messaging.
 */
using System;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Network;
using Fdt.Dtm;
using Fdt.Dtm.IO;
using Fdt.Frame;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DtmProxyRoleAccessRemoteProxy : RemoteProxyBase, IDtmProxyRoleAccess
  {
    public DtmProxyRoleAccessRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDtmProxyRoleAccess
    IDeviceData IDtmProxyRoleAccess.DeviceData
    {
      get { return InvokePropertyGet<IDeviceData>("DeviceData"); }
    }

    IInstanceData IDtmProxyRoleAccess.InstanceData
    {
      get { return InvokePropertyGet<IInstanceData>("InstanceData"); }
    }

    INetworkData IDtmProxyRoleAccess.NetworkData
    {
      get { return InvokePropertyGet<INetworkData>("NetworkData"); }
    }

    IProcessData IDtmProxyRoleAccess.ProcessData
    {
      get { return InvokePropertyGet<IProcessData>("ProcessData"); }
    }

    IComparison IDtmProxyRoleAccess.Comparison
    {
      get { return InvokePropertyGet<IComparison>("Comparison"); }
    }

    IReporting IDtmProxyRoleAccess.Reporting
    {
      get { return InvokePropertyGet<IReporting>("Reporting"); }
    }

    void IDisposable.Dispose()
    {
      // Dispose is forwarded to the remote object as a method named Dispose, instead of calling
      // DisposeRemoteProxy the way DtmProxyRemoteProxy and RootRemoteProxy do.
      InvokeSynchroneousMethodVoid("Dispose");
    }
    #endregion
  }
}
