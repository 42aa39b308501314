/*
 * Carries a serializable value by storing the object itself and letting the formatter serialize it
 * as a field. The deserialization constructor reads it back as ConcreteType, and Get casts it to
 * T.
 */
using System;
using System.Runtime.Serialization;

namespace AppDomainExtension.Carriers.Parameter
{
	[Serializable]
	internal class SerializableParameterCarrier<T> : ParameterCarrier<T>
	{
		private readonly object _serializableObject;

		internal SerializableParameterCarrier(T obj)
			: base(obj)
		{
			_serializableObject = obj;
		}

		protected SerializableParameterCarrier(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			_serializableObject = info.GetValue("_serializableObject", ConcreteType);
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("_serializableObject", _serializableObject);
		}

		public override T Get()
		{
			return (T)_serializableObject;
		}
	}
}
