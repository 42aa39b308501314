using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Helper class for serializing data contracts to XML strings and vice versa.
    /// </summary>
    public static class DataContractHelper
    {
        /// <summary>
        /// Serializes the specified serializable object to a string (XML format).
        /// </summary>
        /// <param name="obj">Serializable object to serialize.</param>
        /// <returns>XML string.</returns>
        public static string Serialize(object obj)
        {
            // The builder collects the whole XML document; the writer must be disposed before
            // ToString so that buffered output is flushed into it.
            var serializedObject = new StringBuilder();
            // The runtime type, not the static one, picks the data contract, so a derived instance
            // serializes as itself; a null obj throws here.
            var type = obj.GetType();

            var ser = new DataContractSerializer(type);
            // Invariant culture keeps number and date text independent of the user's regional
            // settings.
            using (var sw = new StringWriter(serializedObject, CultureInfo.InvariantCulture))
            using (var writer = XmlWriter.Create(sw))
            {
                if (writer != null) ser.WriteObject(writer, obj);
            }
            // Read only after the using blocks end, because XmlWriter flushes on dispose.
            return serializedObject.ToString();
        }

        /// <summary>
        /// Serializes the specified serializable object to a string (XML format).
        /// </summary>
        /// <param name="obj">Serializable object to serialize.</param>
        /// <param name="knownTypes">All known types.</param>
        /// <returns>XML string.</returns>
        public static string Serialize(object obj, IEnumerable<Type> knownTypes)
        {
            var serializedObject = new StringBuilder();
            var type = obj.GetType();

            // A null knownTypes list falls back to the plain serializer instead of failing in the
            // constructor.
            var ser = knownTypes == null ? new DataContractSerializer(type) : new DataContractSerializer(type, knownTypes);
            using (var sw = new StringWriter(serializedObject, CultureInfo.InvariantCulture))
            using (var writer = XmlWriter.Create(sw))
            {
                if (writer != null) ser.WriteObject(writer, obj);
            }
            return serializedObject.ToString();
        }

        /// <summary>
        /// Deserializes the specified XML into an object.
        /// </summary>
        /// <typeparam name="T">
        /// Any serializable class.
        /// </typeparam>
        /// <param name="xml">XML to deserialize.</param>
        /// <returns>Deserialized object instance.</returns>
        /// <exception cref="XmlException">A parsing error occurs and <paramref name="xml"/> is <b>null</b>.</exception>
        public static T Deserialize<T>(string xml) where T : class
        {
            // The contract is built from T itself, so the XML root must match T's data contract
            // name and namespace.
            var desType = typeof(T);
            T deserializedObject;
            using (var read = new StringReader(xml))
            using (var reader = XmlReader.Create(read))
            {
                var ser = new DataContractSerializer(desType);
                // A root element of another contract makes ReadObject throw rather than return
                // null.
                deserializedObject = (T)ser.ReadObject(reader);
            }
            return deserializedObject;
        }

        /// <summary>
        /// Deserializes the specified XML into an object.
        /// </summary>
        /// <typeparam name="T">
        /// Use T in all known type declarations and the calling method. Specifies the type that the method returns. Any data contract serializable class.
        /// </typeparam>
        /// <param name="type">The type of the object that needs to be deserialized.</param>
        /// <param name="xml">XML to deserialize.</param>
        /// <returns>
        /// Deserialized object instance.
        /// </returns>
        /// <exception cref="System.Xml.XmlException">A parsing error occurs and <paramref name="xml"/> is <b>null</b>.</exception>
        public static T Deserialize<T>(Type type, string xml) where T : class
        {
            T deserializedObject;
            using (var read = new StringReader(xml))
            using (var reader = XmlReader.Create(read))
            {
                // The contract comes from type while the result is cast to T, so type must be T or
                // derive from it, or the cast throws.
                var ser = new DataContractSerializer(type);
                deserializedObject = (T)ser.ReadObject(reader);
            }
            return deserializedObject;
        }

        /// <summary>
        /// Deserializes the specified XML into an object.
        /// </summary>
        /// <typeparam name="T">
        /// Use T in all known type declarations and the calling method. Specifies the type that the method returns. Any data contract serializable class.
        /// </typeparam>
        /// <param name="type">The type of the object that needs to be deserialized.</param>
        /// <param name="knownTypes">All known types.</param>
        /// <param name="xml">XML to deserialize.</param>
        /// <returns>
        /// Deserialized object instance.
        /// </returns>
        /// <exception cref="System.Xml.XmlException">A parsing error occurs and <paramref name="xml"/> is <b>null</b>.</exception>
        public static T Deserialize<T>(Type type, IEnumerable<Type> knownTypes, string xml) where T : class
        {
            T deserializedObject;
            using (var read = new StringReader(xml))
            using (var reader = XmlReader.Create(read))
            {
                // Known types must match those used when serializing, or derived instances fail to
                // read back.
                var ser = knownTypes == null ? new DataContractSerializer(type) : new DataContractSerializer(type, knownTypes);
                deserializedObject = (T)ser.ReadObject(reader);
            }
            return deserializedObject;
        }
    }
}
