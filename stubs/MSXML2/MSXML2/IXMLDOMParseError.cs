// Stand-in for the MSXML 6.0 type library (MSXML2): the error of the last load of a document.
namespace MSXML2
{
    public interface IXMLDOMParseError
    {
        /// <summary>0 when the document loaded (and validated) without error.</summary>
        int errorCode { get; }

        string reason { get; }
    }
}
