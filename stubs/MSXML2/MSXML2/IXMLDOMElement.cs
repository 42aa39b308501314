// Stand-in for the MSXML 6.0 type library (MSXML2): a DOM element.
namespace MSXML2
{
    public interface IXMLDOMElement : IXMLDOMNode
    {
    }
}
