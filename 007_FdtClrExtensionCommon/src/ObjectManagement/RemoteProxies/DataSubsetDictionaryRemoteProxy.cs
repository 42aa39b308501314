/*
 * Stands in for a data subset dictionary that lives behind a remote invocation channel. Each
 * IDataSubsetDictionary member is forwarded by name through the call helpers inherited from
 * RemoteProxyBase, and its result comes back typed. The class keeps no state of its own, so every
 * indexer read, lookup, change or enumeration is a helper call. TryGetValue is the only member
 * that builds its invocation by hand, so that it can read back an out parameter.
 */
using System.Collections.Generic;
using System.Collections;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.Storage;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
  internal class DataSubsetDictionaryRemoteProxy : RemoteProxyBase, IDataSubsetDictionary
  {
    public DataSubsetDictionaryRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
      : base(objectReference, managedObjectTable, remoteInvocation)
    {
    }

    #region Implementation of IDataSubsetDictionary
    IDataSubset IDataSubsetDictionary.this[string key]
    {
      get { return InvokeSynchroneousMethod<IDataSubset, string>("get_Item", key); }
    }

    IEnumerator<KeyValuePair<string, IDataSubset>> IEnumerable<KeyValuePair<string, IDataSubset>>.GetEnumerator()
    {
      // Unlike the other members, this call names the declaring interface, the generic enumerable
      // of key and IDataSubset pairs, alongside the method name.
      IEnumerator<KeyValuePair<string, IDataSubset>> result = InvokeSynchroneousMethodOnInterface<IEnumerator<KeyValuePair<string, IDataSubset>>, IEnumerable<KeyValuePair<string, IDataSubset>>>("GetEnumerator");
      return result;
    }

    IEnumerator IEnumerable.GetEnumerator()
    {
      // Routes the non-generic enumerator through the generic one, so both enumeration paths make
      // the same remote call.
      return ((IEnumerable<KeyValuePair<string, IDataSubset>>)this).GetEnumerator();
    }

    IDataSubset IDataSubsetDictionary.Add(string key, byte[] data)
    {
      return InvokeSynchroneousMethod<IDataSubset, string, byte[]>("Add", key, data);
    }

    IDataSubset IDataSubsetDictionary.Add(string key, byte[] data, string descriptor)
    {
      // Shares the remote name Add with the two-argument overload; the extra string type argument
      // and the descriptor value are what set the two calls apart.
      return InvokeSynchroneousMethod<IDataSubset, string, byte[], string>("Add", key, data, descriptor); ;
    }

    bool IDataSubsetDictionary.Remove(string key)
    {
      return InvokeSynchroneousMethod<bool, string>( "Remove", key);
    }

    void IDataSubsetDictionary.Clear()
    {
      InvokeSynchroneousMethodVoid( "Clear");
    }

    bool IDataSubsetDictionary.ContainsKey(string key)
    {
      return InvokeSynchroneousMethod<bool, string>("ContainsKey", key);
    }

    bool IDataSubsetDictionary.TryGetValue(string key, out IDataSubset dataSubset)
    {
      // Gives the out parameter a value of null for the case where the result carries no by-ref
      // values.
      dataSubset = null;
      // Slot 0 holds the wrapped key; slot 1 stays null as the placeholder for the out parameter,
      // which has no input value.
      ParameterCarrier[] parameterCarriers = new ParameterCarrier[]
      {
        ManagedObjectTable.WrapArgument(key),
        null
      };
      // Assembly-qualified names of the two parameter types, in the same order as the carriers,
      // travel with the method name in the MethodReference.
      string[] typeParameters = new string[]
      {
        typeof(string).AssemblyQualifiedName,
        typeof(IDataSubset).AssemblyQualifiedName
      };
      MethodReference methodReference = new MethodReference(MethodType.SynchronousMethod, "TryGetValue", typeParameters);
      InvokeResult invokeResult = RemoteInvocation.InvokeMethod(ObjectReference, methodReference, parameterCarriers);
      bool result = ProcessReturnValue<bool>(invokeResult.ReturnValue);
      // The out value is taken from the first ByRefParameters entry only when that array exists;
      // otherwise dataSubset keeps the null set above, and the bool result is still returned.
      if (invokeResult.ByRefParameters != null)
      {
        dataSubset = ProcessReturnValue<IDataSubset>(invokeResult.ByRefParameters[0]);
      }
      return result;
    }
    #endregion
  }
}
