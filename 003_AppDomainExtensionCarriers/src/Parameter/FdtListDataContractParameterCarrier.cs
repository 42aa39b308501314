/*
 * Carries a list as one XML string per element, written by DataContractHelper with the element's
 * runtime type and any known types KnownTypesAnalyzer finds for it. Get creates a fresh instance
 * of the recorded list type and appends the deserialized elements in their original order. The
 * result is a copy with equal contents, not the original list. The strings, element types and
 * known-type map are all written through ISerializable next to the base ConcreteType.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using Fdt.FrameComponent.Utilities;

namespace AppDomainExtension.Carriers.Parameter
{
    [Serializable]
    internal class FdtListDataContractParameterCarrier<T> : ParameterCarrier<T>
    {
        /// <summary>
        /// Runtime type of each element, at the same index as its XML. Elements of mixed types in
        /// one list are each read back as their own type.
        /// </summary>
        private readonly List<Type> _concreteDataContractTypes;
        /// <summary>
        /// Known types per element type. Two elements of the same type merge their known types into
        /// one list. A type whose elements all had null analyzer results has no entry.
        /// </summary>
        private readonly Dictionary<Type, List<Type>> _knownTypes;
        /// <summary>
        /// Serialized XML of each element, in list order.
        /// </summary>
        private readonly List<string> _serializableObject;

        internal FdtListDataContractParameterCarrier(T obj)
            : base(obj)
        {
            _serializableObject = new List<string>();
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
                string serializedObject;
                if (knownTypeCollection == null)
                {
                    serializedObject = DataContractHelper.Serialize(item);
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
                    serializedObject = DataContractHelper.Serialize(item, knownTypeArray);
                }
                _serializableObject.Add(serializedObject);
            }
        }

        /// <summary>
        /// Formatter constructor. The three names read here must stay identical to those written in
        /// GetObjectData.
        /// </summary>
        protected FdtListDataContractParameterCarrier(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            _serializableObject = (List<string>)info.GetValue("_serializableObject", typeof (List<string>));
            _concreteDataContractTypes =
                (List<Type>)info.GetValue("_concreteDataContractTypes", typeof (List<Type>));
            _knownTypes =
                (Dictionary<Type, List<Type>>)info.GetValue("_knownTypes", typeof (Dictionary<Type, List<Type>>));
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
			// ConcreteType needs a public parameterless constructor, and the new list starts
			// empty.
			var list = (IList)Activator.CreateInstance(ConcreteType);
            int i = 0;
            foreach (string xml in _serializableObject)
            {
                // Example: for elements [A, B, A], strings 0 and 2 are read as A and string 1 as
                // B, with i pairing each string with its recorded type.
                var type = _concreteDataContractTypes[i];
                List<Type> knownTypes;
                // Any recorded known types for this element type are passed in full. Otherwise the
                // plain overload is used, matching an element written without known types.
                if (_knownTypes.TryGetValue(type, out knownTypes))
                {
                    list.Add(DataContractHelper.Deserialize<object>(
                    _concreteDataContractTypes[i], knownTypes.ToArray(), xml));
                }
                else
                {
                    list.Add(DataContractHelper.Deserialize<object>(
                    _concreteDataContractTypes[i], xml));
                }
                ++i;
            }
            return (T)list;
        }
    }
}
