using System.Xml;

namespace MelmeNix.Runtime.Xml
{
    /// <summary>A group of functions of a DTM's function document; its functions are its child elements.</summary>
    internal class DTMFunctions : DTMFunctionBaseElement
    {
        public DTMFunctions(string name, string functionId, string description, DTMFunctionBaseElement parent, DTMFunctionStatus status, XmlNode node)
            : base(name, functionId, description, parent, node)
        {
            Status = status;
        }

        public DTMFunctionStatus Status { get; private set; }
    }

    /// <summary>A group of standard functions of a DTM's function document; its functions are its child elements.</summary>
    internal class DTMStandardFunctions : DTMFunctionBaseElement
    {
        public DTMStandardFunctions(string name, string functionId, string description, DTMFunctionBaseElement parent, Fdt.Dtm.Functions.ApplicationId applicationId, DTMFunctionStatus status, XmlNode node)
            : base(name, functionId, description, parent, node)
        {
            ApplicationId = applicationId;
            Status = status;
        }

        public Fdt.Dtm.Functions.ApplicationId ApplicationId { get; private set; }

        public DTMFunctionStatus Status { get; private set; }
    }

    /// <summary>Stands in the element tree for a deprecated element, which is not shown.</summary>
    internal class DTMFunctionSeparator : DTMFunctionBaseElement
    {
    }
}
