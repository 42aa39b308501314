/*
 * Proxies a remote DTM proxy object. Its identity properties and each of its data, hardware,
 * comparison, reporting, ports and messaging facets are fetched as remote property reads.
 * Role-specific access is obtained through GetDtmProxyRoleAccess. Each getter returns whatever the
 * base helper yields for the remote value, typed as the facet interface, and this class caches
 * nothing between reads.
 */
using System;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm;
using Fdt.Frame;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DtmProxyRemoteProxy : RemoteProxyBase, IDtmProxy
  {
    public DtmProxyRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDtmProxy
    Guid IDtmProxy.DtmSystemTag
    {
      get { return InvokePropertyGet<Guid>("DtmSystemTag"); }
    }

    string IDtmProxy.DtmSystemGuiLabel
    {
      get { return InvokePropertyGet<string>("DtmSystemGuiLabel"); }
    }

    TypeInfo IDtmProxy.DtmType
    {
      get { return InvokePropertyGet<TypeInfo>("DtmType"); }
    }

    IInstanceData IDtmProxy.InstanceData
    {
      get { return InvokePropertyGet<IInstanceData>("InstanceData"); }
    }

    IDeviceData IDtmProxy.DeviceData
    {
      get { return InvokePropertyGet<IDeviceData>("DeviceData"); }
    }

    INetworkData IDtmProxy.NetworkData
    {
      get { return InvokePropertyGet<INetworkData>("NetworkData"); }
    }

    IProcessData IDtmProxy.ProcessData
    {
      get { return InvokePropertyGet<IProcessData>("ProcessData"); }
    }

    IHardwareInformation IDtmProxy.HardwareInformation
    {
      get { return InvokePropertyGet<IHardwareInformation>("HardwareInformation"); }
    }

    IComparison IDtmProxy.Comparison
    {
      get { return InvokePropertyGet<IComparison>("Comparison"); }
    }

    IReporting IDtmProxy.Reporting
    {
      get { return InvokePropertyGet<IReporting>("Reporting"); }
    }

    IPorts IDtmProxy.Ports
    {
      get { return InvokePropertyGet<IPorts>("Ports"); }
    }

    IDtmMessaging IDtmProxy.DtmMessaging
    {
      get { return InvokePropertyGet<IDtmMessaging>("DtmMessaging"); }
    }

    void IDisposable.Dispose()
    {
      // Disposal goes through DisposeRemoteProxy in the base class, unlike
      // DtmProxyRoleAccessRemoteProxy, which forwards Dispose as a remote method.
      DisposeRemoteProxy();
    }

    IDtmProxyRoleAccess IDtmProxy.GetDtmProxyRoleAccess(Guid roleId)
    {
      // The role id is sent as a Guid argument and the result is typed as IDtmProxyRoleAccess.
      return InvokeSynchroneousMethod<IDtmProxyRoleAccess, Guid>("GetDtmProxyRoleAccess", roleId);
    }
    #endregion
  }
}
