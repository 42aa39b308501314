/*
 * Carries a list across a serialization boundary by writing each element separately to a
 * DataContractSerializer byte array. For every element it records the runtime type, plus any known
 * types that KnownTypesAnalyzer reports. Get creates a new instance of the recorded list type and
 * deserializes the elements back in their original order, so the result is a copy rather than the
 * original list. The byte arrays, element types and known-type map travel through ISerializable
 * alongside the base ConcreteType.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using AppDomainExtension.Utility;
using Fdt.FrameComponent.Utilities;

namespace AppDomainExtension.Carriers.Parameter
{
    [Serializable]
    internal class BinaryFdtListDataContractParameterCarrier<T> : ParameterCarrier<T>
    {
        /// <summary>
        /// Runtime type of each element, kept at the same index as its bytes in
        /// _serializableObject.
        /// </summary>
        private readonly List<Type> _concreteDataContractTypes;
        /// <summary>
        /// Known types grouped by element runtime type. Elements of the same type append to one
        /// shared list, which Get passes in full for every element of that type.
        /// </summary>
        private readonly Dictionary<Type, List<Type>> _knownTypes;
        private readonly List<byte[]> _serializableObject;

        internal BinaryFdtListDataContractParameterCarrier(T obj)
            : base(obj)
        {
            _serializableObject = new List<byte[]>();
            _concreteDataContractTypes = new List<Type>();
            _knownTypes = new Dictionary<Type, List<Type>>();
            // The value must implement IList, otherwise this cast throws InvalidCastException.
            var list = (IList)obj;
            foreach (var item in list)
            {
                var concreteType = item.GetType();
                _concreteDataContractTypes.Add(concreteType);
                var knownTypesAnalyzer = new KnownTypesAnalyzer();
                var knownTypeCollection = knownTypesAnalyzer.GetKnownTypes(item);
                byte[] serializedObject;
                // A null analyzer result means the element is written without known types. Its
                // type gets no entry here unless another element of that type supplies one.
                if (knownTypeCollection == null)
                {
                    serializedObject = BinaryDataContractHelper.Serialize(item);
                }
                else
                {
                    Type[] knownTypeArray = knownTypeCollection.ToArray();
                    if (_knownTypes.ContainsKey(concreteType))
                    {
                        _knownTypes[concreteType].AddRange(knownTypeArray);
                    }
                    else
                    {
                        _knownTypes.Add(concreteType, new List<Type>(knownTypeArray));
                    }
                    serializedObject = BinaryDataContractHelper.Serialize(item, knownTypeArray);
                }
                _serializableObject.Add(serializedObject);
            }
        }

        /// <summary>
        /// Formatter constructor. The three names read here must match those written in
        /// GetObjectData, or the fields come back missing.
        /// </summary>
        protected BinaryFdtListDataContractParameterCarrier(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            _serializableObject = (List<byte[]>)info.GetValue("_serializableObject", typeof(List<byte[]>));
            _concreteDataContractTypes =
                (List<Type>)info.GetValue("_concreteDataContractTypes", typeof(List<Type>));
            _knownTypes =
                (Dictionary<Type, List<Type>>)info.GetValue("_knownTypes", typeof(Dictionary<Type, List<Type>>));
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_serializableObject", _serializableObject);
            info.AddValue("_concreteDataContractTypes", _concreteDataContractTypes);
            info.AddValue("_knownTypes", _knownTypes);
        }

        public override T Get()
        {
            // ConcreteType needs a public parameterless constructor for Activator.CreateInstance,
            // and the list it creates starts empty.
            var list = (IList) Activator.CreateInstance(ConcreteType);
            int i = 0;
            foreach (var binary in _serializableObject)
            {
                // i pairs each byte array with its recorded type. For elements [A, B, A], arrays 0
                // and 2 are read as A and array 1 as B.
                var type = _concreteDataContractTypes[i];
                List<Type> knownTypes;
                // An element type with any recorded known types is read with that combined list,
                // even if this particular element was written without them. Other types use the
                // plain overload.
                if (_knownTypes.TryGetValue(type, out knownTypes))
                {
                    list.Add(BinaryDataContractHelper.Deserialize<object>(
                    _concreteDataContractTypes[i], knownTypes.ToArray(), binary));
                }
                else
                {
                    list.Add(BinaryDataContractHelper.Deserialize<object>(
                    _concreteDataContractTypes[i], binary));
                }
                ++i;
            }
            return (T)list;
        }
    }
}
