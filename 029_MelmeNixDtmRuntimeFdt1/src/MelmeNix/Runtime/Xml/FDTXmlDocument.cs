using System;
using System.Xml;

namespace MelmeNix.Runtime.Xml
{
    /// <summary>
    /// An FDT 1.2 XML document: the XML text and its DOM. Setting <see cref="FdtXml"/> parses the text into
    /// <see cref="FDTXmlDOMDocument"/>.
    /// </summary>
    [Serializable]
    internal abstract class FDTXmlDocument
    {
        private string fdtXml;

        [NonSerialized]
        private XmlDocument fdtXmlDomDocument;

        public string FdtXml
        {
            get
            {
                return fdtXml;
            }

            protected set
            {
                var document = new XmlDocument();
                document.LoadXml(value);
                fdtXml = value;
                fdtXmlDomDocument = document;
            }
        }

        public XmlDocument FDTXmlDOMDocument
        {
            get { return fdtXmlDomDocument; }
        }
    }
}
