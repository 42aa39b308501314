/*
 * Forwards DTM information queries to a remote object. The DTM info, device identification info,
 * icons and bitmaps are synchronous calls. The supported type list uses a Begin/End asynchronous
 * pair, where EndGetSupportedTypes must receive the IAsyncResult returned by
 * BeginGetSupportedTypes. DtmInfoBuilderRemoteProxy derives from this class and reuses these
 * members.
 */
using System;
using System.Drawing;
using Fdt.Dtm;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DtmInformationRemoteProxy : RemoteProxyBase, IDtmInformation
  {
    public DtmInformationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDtmInformation
    DtmInfo IDtmInformation.GetDtmInfo()
    {
      return InvokeSynchroneousMethod<DtmInfo>("GetDtmInfo");
    }

    IAsyncResult IDtmInformation.BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
    {
      return InvokeBeginAsyncMethod("BeginGetSupportedTypes", progress, callback, asyncState);
    }

    FdtList<TypeInfo> IDtmInformation.EndGetSupportedTypes(IAsyncResult asyncResult)
    {
      return InvokeEndAsyncMethod<FdtList<TypeInfo>>("EndGetSupportedTypes", asyncResult);
    }

    FdtList<DeviceIdentInfo> IDtmInformation.GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
    {
      // Guid and BusCategory are supplied as generic arguments in the same order as typeId and
      // busCategory.
      return InvokeSynchroneousMethod<FdtList<DeviceIdentInfo>, Guid, BusCategory>("GetDeviceIdentInfo", typeId, busCategory);
    }

    Icon IDtmInformation.GetFdtIcon(string id)
    {
      // Icon and Bitmap results are requested through the same typed helper as other return
      // values, with the System.Drawing type as the result argument.
      return InvokeSynchroneousMethod<Icon, string>("GetFdtIcon", id);
    }

    Bitmap IDtmInformation.GetFdtBitmap(string id)
    {
      return InvokeSynchroneousMethod<Bitmap, string>("GetFdtBitmap", id);
    }
    #endregion
  }
}
