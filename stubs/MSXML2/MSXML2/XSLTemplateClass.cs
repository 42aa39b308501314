// Stand-in for the MSXML 6.0 type library (MSXML2): a compiled XSL style sheet.
namespace MSXML2
{
    public class XSLTemplateClass
    {
        /// <summary>The style sheet document.</summary>
        public IXMLDOMNode stylesheet { get; set; }

        public IXSLProcessor createProcessor()
        {
            return new XSLProcessor(XMLDOMNode.Unwrap(stylesheet));
        }
    }
}
