// Stand-in for the MSXML 6.0 type library (MSXML2): a DOM node, handed on to a System.Xml node.
using System.Xml;

namespace MSXML2
{
    /// <summary>
    /// Wraps a System.Xml node so callers can walk and edit it through the MSXML node interface.
    /// Each read of firstChild, nextSibling or parentNode makes a new wrapper through Wrap. Unwrap
    /// turns a wrapper or a DOMDocument60Class back into its System.Xml node, and gives null for
    /// anything else.
    /// </summary>
    internal class XMLDOMNode : IXMLDOMNode
    {
        internal XMLDOMNode(XmlNode node)
        {
            Node = node;
        }

        internal XmlNode Node { get; private set; }

        public DOMNodeType nodeType
        {
            get { return ToDomNodeType(Node.NodeType); }
        }

        public IXMLDOMNode firstChild
        {
            get { return Wrap(Node.FirstChild); }
        }

        public IXMLDOMNode nextSibling
        {
            get { return Wrap(Node.NextSibling); }
        }

        public IXMLDOMNode parentNode
        {
            get { return Wrap(Node.ParentNode); }
        }

        public string xml
        {
            get { return Node.OuterXml; }
        }

        public IXMLDOMNode removeChild(IXMLDOMNode childNode)
        {
            Node.RemoveChild(Unwrap(childNode));
            return childNode;
        }

        /// <summary>Elements are wrapped as <see cref="IXMLDOMElement"/>, other nodes as plain nodes; null stays null.</summary>
        internal static IXMLDOMNode Wrap(XmlNode node)
        {
            if (node == null)
            {
                return null;
            }

            if (node.NodeType == XmlNodeType.Element)
            {
                return new XMLDOMElement(node);
            }

            return new XMLDOMNode(node);
        }

        internal static XmlNode Unwrap(IXMLDOMNode node)
        {
            var wrapper = node as XMLDOMNode;
            if (wrapper != null)
            {
                return wrapper.Node;
            }

            var document = node as DOMDocument60Class;
            return document == null ? null : document.Document;
        }

        internal static DOMNodeType ToDomNodeType(XmlNodeType nodeType)
        {
            switch (nodeType)
            {
                case XmlNodeType.Element: return DOMNodeType.NODE_ELEMENT;
                case XmlNodeType.Attribute: return DOMNodeType.NODE_ATTRIBUTE;
                case XmlNodeType.Text:
                case XmlNodeType.Whitespace:
                case XmlNodeType.SignificantWhitespace: return DOMNodeType.NODE_TEXT;
                case XmlNodeType.CDATA: return DOMNodeType.NODE_CDATA_SECTION;
                case XmlNodeType.EntityReference: return DOMNodeType.NODE_ENTITY_REFERENCE;
                case XmlNodeType.Entity: return DOMNodeType.NODE_ENTITY;
                case XmlNodeType.ProcessingInstruction:
                case XmlNodeType.XmlDeclaration: return DOMNodeType.NODE_PROCESSING_INSTRUCTION;
                case XmlNodeType.Comment: return DOMNodeType.NODE_COMMENT;
                case XmlNodeType.Document: return DOMNodeType.NODE_DOCUMENT;
                case XmlNodeType.DocumentType: return DOMNodeType.NODE_DOCUMENT_TYPE;
                case XmlNodeType.DocumentFragment: return DOMNodeType.NODE_DOCUMENT_FRAGMENT;
                case XmlNodeType.Notation: return DOMNodeType.NODE_NOTATION;
                default: return DOMNodeType.NODE_INVALID;
            }
        }
    }
}
