/*
 * Presents a key-value collection as IEnumerable<KeyValuePair<TKey, TValue>>, getting each
 * enumerator from a synchronous "GetEnumerator" call through the base helper.
 */
using System.Collections.Generic;
using System.Collections;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class EnumerableProxy<TKey, TValue> : RemoteProxyBase, IEnumerable<KeyValuePair<TKey, TValue>>
    {
        #region Constructor
        public EnumerableProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region IEnumerable<KeyValuePair<TKey,TValue>> Members

        public IEnumerator<KeyValuePair<TKey, TValue>> GetEnumerator()
        {
            // Each call runs the helper again, so two foreach loops over this proxy make two
            // invocations.
            return InvokeSynchroneousMethod<IEnumerator<KeyValuePair<TKey,TValue>>>("GetEnumerator");
        }

        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            // Routes the non-generic form through the generic one so both take the same invocation
            // path.
            return GetEnumerator();
        }

        #endregion
    }
}
