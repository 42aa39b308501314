// Stand-in for the MSXML 6.0 type library (MSXML2): a schema cache.
namespace MSXML2
{
    public interface IXMLDOMSchemaCollection
    {
        /// <summary>Adds the schema found at the location (a file path or URL) under the namespace URI.</summary>
        void add(string namespaceURI, object var);
    }
}
