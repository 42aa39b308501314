// Stand-in for the MSXML 6.0 type library (MSXML2): the outcome of the last load of a document.
namespace MSXML2
{
    internal class XMLDOMParseError : IXMLDOMParseError
    {
        internal XMLDOMParseError(int errorCode, string reason)
        {
            this.errorCode = errorCode;
            this.reason = reason;
        }

        public int errorCode { get; private set; }

        public string reason { get; private set; }
    }
}
