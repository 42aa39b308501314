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
        public byte[] Serialize(object value)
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
                    new DataContractSerializer(value.GetType()).WriteObject(writer, value);
                    writer.WriteEndElement();
                }

                return stream.ToArray();
            }
        }

        public T Deserialize<T>(byte[] data) where T : class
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
                Type type = typeName != null ? Type.GetType(typeName, true) : typeof(T);
                reader.ReadStartElement("Value");
                return (T)new DataContractSerializer(type).ReadObject(reader);
            }
        }
    }
}
