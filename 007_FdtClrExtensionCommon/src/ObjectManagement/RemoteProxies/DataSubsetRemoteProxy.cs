/*
 * Proxies a single remote data subset: the key and descriptor are read or written as remote
 * property calls, and the byte content is moved whole through ReadData and WriteData, with every
 * access forwarded by name through the RemoteProxyBase helpers rather than served locally.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.Storage;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DataSubsetRemoteProxy : RemoteProxyBase, IDataSubset
  {
    public DataSubsetRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDataSubset
    string IDataSubset.Key 
    {
      get { return InvokePropertyGet<string>("Key"); }
    }

    string IDataSubset.Descriptor
    {
      get { return InvokePropertyGet<string>("Descriptor"); }
      set { InvokePropertySet("Descriptor", value); }
    }
    
    byte[] IDataSubset.ReadData()
    {
      return InvokeSynchroneousMethod<byte[]>("ReadData");
    }

    void IDataSubset.WriteData(byte[] data)
    {
      InvokeSynchroneousMethodVoid("WriteData", data);
    }
    #endregion
  }
}
