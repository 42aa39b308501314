using System.IO;
using System.Runtime.Serialization;
using System.Xml;

namespace MelmeNix.Runtime.Persistence.Utilities
{
    /// <summary>
    /// Reads an FDT data type from the XML text its data contract serializer writes.
    /// </summary>
    internal static class SimpleSerializer
    {
        public static T Deserialize<T>(string xml)
        {
            using (var reader = XmlReader.Create(new StringReader(xml)))
            {
                return (T)new DataContractSerializer(typeof(T)).ReadObject(reader);
            }
        }
    }
}
