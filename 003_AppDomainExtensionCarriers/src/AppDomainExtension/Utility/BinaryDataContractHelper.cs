/*
 * Converts objects to DataContractSerializer byte arrays and back, using a fresh in-memory stream
 * for each call. Serialize builds the serializer for the object's runtime type, so the bytes
 * describe that type rather than the declared one. The known-types overloads need the same type
 * list on both sides for derived or nested contract types to round-trip.
 */
using System;
using System.IO;
using System.Runtime.Serialization;

namespace AppDomainExtension.Utility
{
	internal class BinaryDataContractHelper
	{
		public static byte[] Serialize(object obj)
		{
			var objType = obj.GetType();
			var serializer = new DataContractSerializer(objType);
			using (var writer = new MemoryStream())
			{
				serializer.WriteObject(writer, obj);
				return writer.ToArray();
			}
		}

		public static byte[] Serialize(object obj, Type[] knownTypes)
		{
			var objType = obj.GetType();
			var serializer = new DataContractSerializer(objType, knownTypes);
			using (var writer = new MemoryStream())
			{
				serializer.WriteObject(writer, obj);
				return writer.ToArray();
			}
		}

		public static T Deserialize<T>(byte[] data) where T : class
		{
			var objType = typeof(T);
			T result;
			using (MemoryStream reader = new MemoryStream(data))
			{
				var serializer = new DataContractSerializer(objType);
				// The cast throws InvalidCastException when the root object read from the bytes is
				// not a T.
				result = (T)serializer.ReadObject(reader);
			}
			return result;
		}

		/// <summary>
		/// The root type comes from the argument instead of T, so callers can ask for object and
		/// still read the concrete type recorded at write time.
		/// </summary>
		public static T Deserialize<T>(Type type, byte[] data) where T : class
		{
			T result;
			using (MemoryStream reader = new MemoryStream(data))
			{
				var serializer = new DataContractSerializer(type);

				result = (T)serializer.ReadObject(reader);
			}
			return result;
		}

		public static T Deserialize<T>(Type type, Type[] knownTypes, byte[] data) where T : class
		{
			T result;
			using (MemoryStream reader = new MemoryStream(data))
			{
				var serializer = new DataContractSerializer(type, knownTypes);

				result = (T)serializer.ReadObject(reader);
			}
			return result;
		}
	}
}
