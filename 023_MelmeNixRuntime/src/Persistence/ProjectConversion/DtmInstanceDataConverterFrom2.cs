/*
 * Unpacks DTM instance data stored as a binary-serialized SortedList and writes its entries into a
 * UComPropertyBagImpl, returning that bag's buffer. Deserialization goes through CoreTypesBinder,
 * which raises SerializationException when it refuses a type. That exception, a null result or a
 * root object that is not a SortedList each make the method return the input bytes unchanged.
 * Other exception types reach the caller.
 */
using System;
using System.Collections;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Security.Permissions;
using MelmeNix.Runtime.Fdt1Runtime;
using MelmeNix.Runtime.Data;

namespace MelmeNix.Runtime.Persistence.ProjectConversion
{
    /// <summary>
    ///  Component responsible for converting DTM instance data from the FDT2 respresentation to the data the current DFrame can understand.
    /// </summary>
    class DtmInstanceDataConverterFrom2 : IDtmInstanceDataConverter
    {
        public byte[] ConvertFdt1DtmInstanceData(byte[] sourceData)
        {
            // Null and empty input are returned as is, before any stream is created.
            if (sourceData == null || sourceData.Length == 0)
                return sourceData;

            SortedList deserialized;

            try
            {
                using (MemoryStream stream = new MemoryStream(sourceData))
                {
                    BinaryFormatter formatter = new BinaryFormatter();
                    formatter.Binder = new CoreTypesBinder();
                    deserialized = formatter.Deserialize(stream) as SortedList;
                }
            }
            catch (SerializationException)
            {
                return sourceData;
            }

            if (deserialized == null)
                return sourceData;

            UComPropertyBagImpl propertyBag = new UComPropertyBagImpl();

            for (int i = 0; i < deserialized.Count; i++)
            {
                // Keys must be strings or this cast throws. Entries are written in the
                // SortedList's sorted key order, so keys added as "b", "a" are written as "a" then
                // "b".
                string key = (string) deserialized.GetKey(i);
                object value = deserialized.GetByIndex(i);
                propertyBag.Write(key, value);
            }

            return propertyBag.Buffer;
        }

        /// <summary>
        /// Restricts deserialization to plain core library types, as stored in a property bag.
        /// </summary>
        private sealed class CoreTypesBinder : SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                // Only names from the core library are looked up, given either bare or followed by
                // a comma and version details. Any type name containing
                // DelegateSerializationHolder is refused before lookup.
                if (assemblyName != null && typeName != null
                    && (assemblyName == "mscorlib" || assemblyName.StartsWith("mscorlib,", StringComparison.Ordinal))
                    && typeName.IndexOf("DelegateSerializationHolder", StringComparison.Ordinal) < 0)
                {
                    // An unknown type name yields null instead of an exception and falls through
                    // to the throw below.
                    Type type = typeof(object).Assembly.GetType(typeName, false);
                    if (type != null && IsPlainDataType(type))
                        return type;
                }

                throw new SerializationException("Type is not allowed in DTM instance data: " + typeName);
            }

            private static bool IsPlainDataType(Type type)
            {
                // Arrays are judged by their element type, so int[][] passes via int[] and then
                // int.
                if (type.IsArray)
                    return IsPlainDataType(type.GetElementType());

                // Types from other assemblies and all delegate types fail here. Through the
                // recursion below, so does any generic type that has such a type as an argument.
                if (type.Assembly != typeof(object).Assembly || typeof(Delegate).IsAssignableFrom(type))
                    return false;

                if (type.IsGenericType)
                {
                    foreach (Type argument in type.GetGenericArguments())
                    {
                        if (!IsPlainDataType(argument))
                            return false;
                    }
                }

                if (type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal)
                    || type == typeof(DateTime) || type == typeof(DateTimeOffset) || type == typeof(TimeSpan)
                    || type == typeof(Guid))
                    return true;

                // Remaining core types pass only by namespace, e.g. Hashtable or List<string>.
                string ns = type.Namespace;
                return ns == "System.Collections" || ns == "System.Collections.Generic" || ns == "System.Globalization";
            }
        }
    }
}
