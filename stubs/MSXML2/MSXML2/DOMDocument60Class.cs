// Stand-in for the MSXML 6.0 type library (MSXML2): the DOM document, handed on to a System.Xml document.
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Schema;

namespace MSXML2
{
    [ProgId("DomDocument60.DOMDocument")]
    public class DOMDocument60Class : IXMLDOMDocument2
    {
        private XmlNamespaceManager selectionNamespaces;

        public DOMDocument60Class()
        {
            Document = new XmlDocument();
            parseError = new XMLDOMParseError(0, string.Empty);
        }

        internal XmlDocument Document { get; private set; }

        public bool async { get; set; }

        /// <summary>
        /// validateOnParse defaults to false here, whereas an MSXML 6.0 document starts with it set
        /// to true.
        /// </summary>
        public bool validateOnParse { get; set; }

        public bool resolveExternals { get; set; }

        public object schemas { get; set; }

        public IXMLDOMParseError parseError { get; private set; }

        public DOMNodeType nodeType
        {
            get { return DOMNodeType.NODE_DOCUMENT; }
        }

        public IXMLDOMNode firstChild
        {
            get { return XMLDOMNode.Wrap(Document.FirstChild); }
        }

        public IXMLDOMNode nextSibling
        {
            get { return null; }
        }

        public IXMLDOMNode parentNode
        {
            get { return null; }
        }

        public string xml
        {
            get { return Document.OuterXml; }
        }

        /// <summary>
        /// Loads the document from the text; with validateOnParse it is validated against the schema cache in
        /// <see cref="schemas"/>. A failure leaves the document empty and is reported through <see cref="parseError"/>.
        /// </summary>
        public bool loadXML(string bstrXML)
        {
            XmlResolver resolver = resolveExternals ? new XmlUrlResolver() : null;
            var document = new XmlDocument { XmlResolver = resolver };
            try
            {
                var schemaCache = schemas as XMLSchemaCache60Class;
                if (validateOnParse && schemaCache != null)
                {
                    var textReader = new XmlTextReader(new StringReader(bstrXML)) { XmlResolver = resolver };
                    using (var reader = new XmlValidatingReader(textReader) { ValidationType = ValidationType.Auto })
                    {
                        reader.Schemas.Add(schemaCache.Schemas);
                        document.Load(reader);
                    }
                }
                else
                {
                    document.LoadXml(bstrXML);
                }
            }
            catch (Exception e) when (e is XmlException || e is XmlSchemaException)
            {
                Document = new XmlDocument();
                // The error code is the .NET HRESULT of the exception and the reason is its
                // message, not the parse error codes and texts that MSXML reports.
                parseError = new XMLDOMParseError(Marshal.GetHRForException(e), e.Message);
                return false;
            }

            Document = document;
            // A successful load drops the prefix declarations set through setProperty, whereas
            // MSXML keeps document properties across loads.
            selectionNamespaces = null;
            parseError = new XMLDOMParseError(0, string.Empty);
            return true;
        }

        /// <summary>Only the property "SelectionNamespaces" (prefix declarations for the XPath queries) is known.</summary>
        public void setProperty(string name, object value)
        {
            // Any other name throws here, even properties that MSXML 6.0 accepts, such as
            // SelectionLanguage or ProhibitDTD.
            if (name != "SelectionNamespaces")
            {
                throw new ArgumentException("Unknown property " + name, "name");
            }

            selectionNamespaces = new XmlNamespaceManager(Document.NameTable);
            foreach (Match declaration in Regex.Matches((string)value, @"xmlns:(\w+)\s*=\s*(['""])(.*?)\2"))
            {
                selectionNamespaces.AddNamespace(declaration.Groups[1].Value, declaration.Groups[3].Value);
            }
        }

        public IXMLDOMNode selectSingleNode(string queryString)
        {
            XmlNode node = selectionNamespaces == null
                ? Document.SelectSingleNode(queryString)
                : Document.SelectSingleNode(queryString, selectionNamespaces);
            return XMLDOMNode.Wrap(node);
        }

        public IXMLDOMNode removeChild(IXMLDOMNode childNode)
        {
            Document.RemoveChild(XMLDOMNode.Unwrap(childNode));
            return childNode;
        }
    }
}
