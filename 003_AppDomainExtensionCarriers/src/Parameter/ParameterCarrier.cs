/*
 * Abstract base for serializable wrappers that carry a value across a boundary and rebuild it with
 * Get. It records the value's runtime type, serialized as ConcreteType, for subclasses to rebuild
 * from.
 */
using System;
using System.Runtime.Serialization;

namespace AppDomainExtension.Carriers.Parameter
{
	[Serializable]
	internal abstract class ParameterCarrier<T> : ISerializable
	{
		protected Type ConcreteType;

		protected ParameterCarrier(object obj)
		{
			ConcreteType = obj.GetType();
		}

		protected ParameterCarrier(SerializationInfo info, StreamingContext context)
		{
			ConcreteType = (Type) info.GetValue("ConcreteType", typeof (Type));
		}

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("ConcreteType", ConcreteType);
		}

		public abstract T Get();
	}
}
