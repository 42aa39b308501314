// Stand-in for the MSXML 6.0 type library (MSXML2): a DOM element, handed on to a System.Xml element.
using System.Xml;

namespace MSXML2
{
    internal class XMLDOMElement : XMLDOMNode, IXMLDOMElement
    {
        internal XMLDOMElement(XmlNode node)
            : base(node)
        {
        }
    }
}
