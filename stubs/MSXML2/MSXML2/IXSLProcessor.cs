// Stand-in for the MSXML 6.0 type library (MSXML2): an XSL processor made from a template.
namespace MSXML2
{
    public interface IXSLProcessor
    {
        /// <summary>The document to transform.</summary>
        object input { get; set; }

        /// <summary>Where the result goes: a COM stream (written as UTF-16) or a <see cref="System.IO.Stream"/>.</summary>
        object output { get; set; }

        bool transform();
    }
}
