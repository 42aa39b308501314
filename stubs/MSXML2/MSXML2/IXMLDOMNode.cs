// Stand-in for the MSXML 6.0 type library (MSXML2): a DOM node.
namespace MSXML2
{
    public interface IXMLDOMNode
    {
        DOMNodeType nodeType { get; }

        IXMLDOMNode firstChild { get; }

        IXMLDOMNode nextSibling { get; }

        IXMLDOMNode parentNode { get; }

        /// <summary>The node and its children as XML text.</summary>
        string xml { get; }

        IXMLDOMNode removeChild(IXMLDOMNode childNode);
    }
}
