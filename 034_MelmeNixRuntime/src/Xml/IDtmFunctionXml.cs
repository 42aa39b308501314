/*
 * Read-only view of a DTM's function descriptions: arrays of documents, functions, standard
 * functions and root elements, plus FDT XML available as a string and as an XmlDocument.
 */
using System.Xml;

namespace MelmeNix.Runtime.Xml
{
    public interface IDtmFunctionXml
    {
        DTMDocument[] Documents
        {
            get;
        }
        DTMFunction[] Functions
        {
            get;
        }
        DTMStandardFunction[] StandardFunctions
        {
            get;
        }
        DTMFunctionBaseElement[] RootElements
        {
            get;
        }

        string FdtXml
        {
            get;
        }

        XmlDocument FDTXmlDOMDocument
        {
            get;
        }
    }
}
