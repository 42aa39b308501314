using System;
using System.IO;
using System.Runtime.Serialization;
using System.Xml;

namespace MelmeNix.Runtime.Persistence.Utilities
{
    /// <summary>
    /// Serializes FDT data types (data contracts) for the catalog: to and from bytes of their XML, with the run
    /// time type written along, so a derived type reads back as itself.
    /// </summary>
    public class StandardSerializer
    {
        public StandardSerializer()
        {
        }

        /// <summary>(FDT 3 runtime) The hash calculator is not used: the stand-in writes no hashes.</summary>
        public StandardSerializer(MelmeNix.DtmRuntime.IHashCalculator hashCalculator)
        {
        }

        /// <summary>(FDT 3 runtime) With the known types (written along by name) the data may hold derived types.</summary>
        public byte[] Serialize(object value, System.Collections.Generic.IEnumerable<Type> knownTypes)
        {
            return Serialize(value, knownTypes == null ? new Type[0] : System.Linq.Enumerable.ToArray(knownTypes));
        }

        /// <summary>(FDT 3 runtime) The type names written along are found by the resolver (then by Type.GetType).</summary>
        public T Deserialize<T>(byte[] data, MelmeNix.DtmRuntime.ITypeResolver typeResolver) where T : class
        {
            return Deserialize<T>(data, name => (typeResolver != null ? typeResolver.GetType(name) : null) ?? Type.GetType(name, true));
        }

        public byte[] Serialize(object value)
        {
            return Serialize(value, new Type[0]);
        }

        private byte[] Serialize(object value, Type[] knownTypes)
        {
            if (value == null)
            {
                throw new ArgumentNullException("value");
            }

            using (var stream = new MemoryStream())
            {
                using (var writer = XmlWriter.Create(stream))
                {
                    writer.WriteStartElement("Value");
                    writer.WriteAttributeString("type", value.GetType().AssemblyQualifiedName);
                    if (knownTypes.Length > 0)
                    {
                        writer.WriteAttributeString("knownTypes", string.Join("|", System.Linq.Enumerable.Select(knownTypes, t => t.AssemblyQualifiedName)));
                    }
                    new DataContractSerializer(value.GetType(), knownTypes).WriteObject(writer, value);
                    writer.WriteEndElement();
                }

                return stream.ToArray();
            }
        }

        public T Deserialize<T>(byte[] data) where T : class
        {
            return Deserialize<T>(data, name => Type.GetType(name, true));
        }

        /// <summary>(FDT 2 runtime) As <see cref="Deserialize{T}(byte[])"/>, but null when the data is not of that type.</summary>
        public T TryDeserialize<T>(byte[] data) where T : class
        {
            try
            {
                return Deserialize<T>(data) as T;
            }
            catch (Exception ex) when (ex is SerializationException || ex is XmlException || ex is TypeLoadException || ex is InvalidCastException || ex is System.IO.FileNotFoundException)
            {
                return null;
            }
        }

        private T Deserialize<T>(byte[] data, Func<string, Type> getType) where T : class
        {
            if (data == null || data.Length == 0)
            {
                return null;
            }

            using (var stream = new MemoryStream(data))
            using (var reader = XmlReader.Create(stream))
            {
                reader.MoveToContent();
                string typeName = reader.GetAttribute("type");
                Type type = typeName != null ? getType(typeName) : typeof(T);
                string knownTypeNames = reader.GetAttribute("knownTypes");
                var knownTypes = string.IsNullOrEmpty(knownTypeNames) ? new Type[0] : System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(knownTypeNames.Split('|'), getType));
                reader.ReadStartElement("Value");
                return (T)new DataContractSerializer(type, knownTypes).ReadObject(reader);
            }
        }
    }
}
