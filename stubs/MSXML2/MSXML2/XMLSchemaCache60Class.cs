// Stand-in for the MSXML 6.0 type library (MSXML2): the schema cache, handed on to a System.Xml schema
// collection (which also reads XDR schemas).
using System.Runtime.InteropServices;
using System.Xml.Schema;

namespace MSXML2
{
    [ProgId("DomDocument60.XMLSchemaCache")]
    public class XMLSchemaCache60Class : IXMLDOMSchemaCollection
    {
        public XMLSchemaCache60Class()
        {
            Schemas = new XmlSchemaCollection();
        }

        internal XmlSchemaCollection Schemas { get; private set; }

        public void add(string namespaceURI, object var)
        {
            Schemas.Add(namespaceURI, (string)var);
        }
    }
}
