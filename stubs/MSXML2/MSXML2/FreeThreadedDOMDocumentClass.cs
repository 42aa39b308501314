// Stand-in for the MSXML 6.0 type library (MSXML2): the free-threaded DOM document (same as the plain one here).
namespace MSXML2
{
    public class FreeThreadedDOMDocumentClass : DOMDocument60Class
    {
    }
}
