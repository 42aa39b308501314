/*
 * Implements a key-value enumerator whose MoveNext, Reset, Dispose and Current calls all go to
 * RemoteProxyBase helpers by name. Current arrives as a KeyValuePairCarrier, which ProcessCurrent
 * turns into a KeyValuePair: the key is resolved from its carrier, and the value either becomes an
 * object taken from the managed object table or is resolved as a plain value.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class EnumeratorProxy<TKey, TValue> : RemoteProxyBase, IEnumerator<KeyValuePair<TKey, TValue>>
    {
        #region Constructor
        public EnumeratorProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region IEnumerator<KeyValuePair<TKey,TValue>> Members

        KeyValuePair<TKey, TValue> IEnumerator<KeyValuePair<TKey, TValue>>.Current
        {
            get 
            {
                // A null carrier gives a default pair, for example (null, 0) when TKey is string
                // and TValue is int.
                var current = InvokePropertyGet<KeyValuePairCarrier>("Current");
                if (current == null)
                    return new KeyValuePair<TKey, TValue>();

                return ProcessCurrent(current);
            }
        }

        #endregion

        #region IDisposable Members

        void IDisposable.Dispose()
        {
            // Passes IDisposable as the interface type because Dispose is implemented explicitly
            // for it.
            InvokeSynchroneousMethodVoidOnInterface<IDisposable>("Dispose");
        }

        #endregion

        #region IEnumerator Members

        object IEnumerator.Current
        {
            get
            {
                // Uses the interface-qualified helper because this is the explicit IEnumerator
                // member; any result that is not a KeyValuePairCarrier, null or not, is returned
                // as null.
                var current = InvokePropertyGetOnInterface<IEnumerator, object>("Current");
                var keyValuePairCarrier = current as KeyValuePairCarrier;
                if (keyValuePairCarrier == null)
                    return null;

                // The pair is boxed here because the property type is object.
                return ProcessCurrent(keyValuePairCarrier);
            }
        }

        bool IEnumerator.MoveNext()
        {
            return InvokeSynchroneousMethodOnInterface<bool, IEnumerator>("MoveNext");
        }

        void IEnumerator.Reset()
        {
           InvokeSynchroneousMethodVoidOnInterface<IEnumerator>("Reset");
        }

        #endregion

        private KeyValuePair<TKey, TValue> ProcessCurrent(KeyValuePairCarrier current)
        {
            // The cast throws InvalidCastException if the resolved key is not a TKey, and a null
            // result with a value-type TKey throws NullReferenceException.
            var currentKey = (TKey)ParameterCarrier.Resolve(current.Key);
            
            var currentValue = default(TValue);
            // An object reference becomes a proxy value and a plain value is resolved from its
            // parameter carrier. A null one leaves currentValue at default(TValue).
            if (current.Value != null && current.Value.IsObjectReference)
            {
                var value = current.Value.ResolveObjectReference();
                var remoteObject = ManagedObjectTable.GetOrAddRemoteObject(value);
                // If the table returns null, the value stays default(TValue) and the key is still
                // returned.
                if (remoteObject != null)
                    currentValue = (TValue)remoteObject;
            }
            else if (current.Value != null)
            {
                currentValue = (TValue)ParameterCarrier.Resolve(current.Value);
            }
            return new KeyValuePair<TKey, TValue>(currentKey, currentValue);
        }
    }
}
