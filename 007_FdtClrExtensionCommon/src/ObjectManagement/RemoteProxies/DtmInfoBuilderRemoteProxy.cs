/*
 * Extends the DTM information proxy with the builder members, so everything from IDtmInformation
 * is inherited and only StaticFunctions, Init and Dispose are added here. Dispose releases the
 * proxy through DisposeRemoteProxy instead of forwarding a remote call. Init passes the root path,
 * the init data and the trace object to the remote side.
 */
using System;
using Fdt.Frame;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DtmInfoBuilderRemoteProxy : DtmInformationRemoteProxy, IDtmInfoBuilder
  {
    public DtmInfoBuilderRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDtmInfoBuilder
    IStaticFunctionInformation IDtmInfoBuilder.StaticFunctions
    {
      get { return InvokePropertyGet<IStaticFunctionInformation>("StaticFunctions"); }
    }

    void IDisposable.Dispose()
    {
      DisposeRemoteProxy();
    }

    void IDtmInfoBuilder.Init(string dtmRootPath, string dtmInitData, ITrace trace)
    {
      InvokeSynchroneousMethodVoid("Init", dtmRootPath, dtmInitData, trace);

    }
    #endregion
  }
}
