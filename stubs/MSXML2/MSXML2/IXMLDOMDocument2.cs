// Stand-in for the MSXML 6.0 type library (MSXML2): a DOM document with schema validation and selection
// namespaces.
namespace MSXML2
{
    public interface IXMLDOMDocument2 : IXMLDOMNode
    {
        bool async { get; set; }

        bool validateOnParse { get; set; }

        bool resolveExternals { get; set; }

        /// <summary>The schema cache (an <see cref="IXMLDOMSchemaCollection"/>) the document is validated against.</summary>
        object schemas { get; set; }

        IXMLDOMParseError parseError { get; }

        bool loadXML(string bstrXML);

        void setProperty(string name, object value);

        IXMLDOMNode selectSingleNode(string queryString);
    }
}
