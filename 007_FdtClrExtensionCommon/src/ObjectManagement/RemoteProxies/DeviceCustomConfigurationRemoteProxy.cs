/*
 * Forwards a device's custom configuration operations to a remote object using the Begin/End
 * asynchronous pattern. Each Begin call returns the IAsyncResult produced by the base helper, and
 * the matching End call must be given that same object to get the result. Only the Begin/End pairs
 * for reading all data info and for enabling parameters are implemented here.
 */
using System;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.DataAccess;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DeviceCustomConfigurationRemoteProxy : RemoteProxyBase, IDeviceCustomConfiguration
  {
    public DeviceCustomConfigurationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDeviceCustomConfiguration
    IAsyncResult ICustomConfiguration.BeginGetAllDataInfo(AsyncCallback callback, object asyncState)
    {
      return InvokeBeginAsyncMethod("BeginGetAllDataInfo", callback, asyncState);
    }

    DataInfo ICustomConfiguration.EndGetAllDataInfo(IAsyncResult asyncResult)
    {
      return InvokeEndAsyncMethod<DataInfo>("EndGetAllDataInfo", asyncResult);
    }

    IAsyncResult ICustomConfiguration.BeginEnableParameters(FdtList<IdReference> accessibleDataItemIds, AsyncCallback callback, object asyncState)
    {
      // The id list type is given as a generic argument, so the list travels as a typed argument
      // next to the callback and state.
      return InvokeBeginAsyncMethod<FdtList<IdReference>>("BeginEnableParameters", accessibleDataItemIds, callback, asyncState);
    }

    void ICustomConfiguration.EndEnableParameters(IAsyncResult asyncResult)
    {
      InvokeEndAsyncMethodVoid("EndEnableParameters", asyncResult);
    }
    #endregion
  }
}
