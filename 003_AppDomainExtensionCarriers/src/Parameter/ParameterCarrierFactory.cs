/*
 * Chooses a ParameterCarrier for a value by its runtime type. Null gives null. Non-generic
 * serializable types are carried as they are, and data-contract types as XML. Serializable generic
 * types are carried only when all their type arguments are serializable too. FdtList instances are
 * carried as per-element XML, and anything else throws ArgumentException.
 */
using System;
using System.Reflection;
using System.Runtime.Serialization;

namespace AppDomainExtension.Carriers.Parameter
{
	internal class ParameterCarrierFactory
	{
		public static ParameterCarrier<T> Create<T>(T obj)
		{
			if (obj == null)
			{
				return null;
			}

			var objType = obj.GetType();

			// Order matters: a type that is both serializable and marked with DataContract takes
			// this serializable path.
			if (objType.IsSerializable && !objType.IsGenericType)
			{
				return new SerializableParameterCarrier<T>(obj);
			}

			if (Attribute.IsDefined(objType, typeof(DataContractAttribute)))
			{
				return new DataContractParameterCarrier<T>(obj);
			}

			if (objType.IsSerializable && objType.IsGenericType)
			{
				if (RecursiveIsSerializable(objType))
				{
					return new SerializableParameterCarrier<T>(obj);
				}
				throw new ArgumentException("Type of obj is not supported.", "obj");
			}

			if (objType.GetGenericTypeDefinition() == typeof(Fdt.FdtList<>))
			{
				return new FdtListDataContractParameterCarrier<T>(obj);
			}

			throw new ArgumentException("Type of obj is not supported.", "obj");
		}

		/// <summary>
		/// Example: List&lt;Dictionary&lt;string,int&gt;&gt; checks Dictionary&lt;string,int&gt;,
		/// then string and int. The first argument that is not serializable ends the search with
		/// false.
		/// </summary>
		private static bool RecursiveIsSerializable(Type type)
		{
			if (type.IsGenericType)
			{
				bool isSerializable = false;
				var types = type.GetGenericArguments();
				foreach (var item in types)
				{
					isSerializable = RecursiveIsSerializable(item);
					if (!isSerializable)
					{
						break;
					}
				}
				return isSerializable;
			}
			return type.IsSerializable;
		}
	}
}
