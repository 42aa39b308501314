using System;
using System.Xml;

namespace MelmeNix.Runtime.Xml
{
    /// <summary>Base of the FDT 1.2 XML documents that DTMs exchange: the XML text and its DOM.</summary>
    public abstract class DtmXmlDocument
    {
        protected DtmXmlDocument(string xml)
        {
            Xml = xml;
        }

        public string Xml { get; private set; }

        public XmlDocument ToXmlDocument()
        {
            var document = new XmlDocument();
            document.LoadXml(Xml);
            return document;
        }
    }

    /// <summary>A DTM's parameter document.</summary>
    public class DTMParameterXml : DtmXmlDocument
    {
        public DTMParameterXml(string xml) : base(xml) { }
    }

    /// <summary>A list of instance or device data items with their values.</summary>
    public class DTMItemListXml : DtmXmlDocument
    {
        public DTMItemListXml(string xml) : base(xml) { }
    }

    /// <summary>A selection of data items to read.</summary>
    public class DTMItemSelectionListXml : DtmXmlDocument
    {
        public DTMItemSelectionListXml(string xml) : base(xml) { }
    }

    /// <summary>The list of data items a DTM offers.</summary>
    public class DTMItemInfoListXml : DtmXmlDocument
    {
        public DTMItemInfoListXml(string xml) : base(xml) { }
    }

    /// <summary>A document entry of a DTM's function document.</summary>
    public class DTMDocument
    {
    }

    /// <summary>A function entry of a DTM's function document.</summary>
    public class DTMFunction
    {
    }

    /// <summary>A standard function entry of a DTM's function document.</summary>
    public class DTMStandardFunction
    {
    }

    /// <summary>A root element of a DTM's function document.</summary>
    public class DTMFunctionBaseElement
    {
    }
}
