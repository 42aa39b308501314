// Stand-in for the FDT 2 common components (Fdt.Transformers): the XML form the stand-in transformers write and read.
// The protocol transformers map FDT 1.2 XML and FDT 2 data types into each other; the stand-ins, which know no
// protocol, write the data types as data contract XML (one element per data type) and read that XML back.
using System;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace Fdt.Transformers
{
    internal static class TransformerXml
    {
        internal const string Namespace = "http://fdt.org/Fdt";

        /// <summary>A document with the given root element that holds the data types (nulls are left out).</summary>
        internal static string Write(string rootName, params object[] datatypes)
        {
            var root = new XElement(XName.Get(rootName, Namespace));
            foreach (object datatype in datatypes.Where(d => d != null))
            {
                var serializer = new DataContractSerializer(datatype.GetType());
                var text = new StringBuilder();
                using (XmlWriter writer = XmlWriter.Create(text, new XmlWriterSettings { OmitXmlDeclaration = true }))
                {
                    serializer.WriteObject(writer, datatype);
                }

                root.Add(XElement.Parse(text.ToString()));
            }

            return root.ToString();
        }

        /// <summary>The data type of the given type in a document written by <see cref="Write"/> (null when it holds none).</summary>
        internal static T Read<T>(string xml) where T : class
        {
            var serializer = new DataContractSerializer(typeof(T));
            foreach (XElement element in XElement.Parse(xml).Elements())
            {
                using (XmlReader reader = element.CreateReader())
                {
                    if (serializer.IsStartObject(reader))
                    {
                        return (T)serializer.ReadObject(reader);
                    }
                }
            }

            return null;
        }
    }
}
