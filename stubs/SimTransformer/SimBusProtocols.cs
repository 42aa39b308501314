// Stand-in protocol transformer: the protocols it serves and their FDT 1.2 communication XML.
using System;
using System.Xml.Linq;

namespace SimTransformer
{
    /// <summary>
    /// The stand-in buses: SimBus (the FDT 2 stand-in DTMs') and SimBus1 (the FDT 1.2 stand-in DTMs'). Both carry text
    /// telegrams ("READ id", "WRITE id=value"). Their FDT 1.2 communication XML is one element in an FDT root
    /// (namespace <see cref="Namespace"/>): ConnectRequest busAddress, ConnectResponse communicationReference,
    /// TransactionRequest/-Response communicationReference and data (the telegram), DisconnectRequest/-Response
    /// communicationReference, CommunicationError description.
    /// </summary>
    public static class SimBusProtocols
    {
        public static readonly Guid SimBus = new Guid("5D3F1A52-7C0B-4A3E-9C57-2E5B1F0A6D21");
        public static readonly Guid SimBus1 = new Guid("5E1B0501-7A3C-4D2B-9F61-51D0B0500001");
        public const string Namespace = "x-schema:FDTSimBus1CommunicationSchema.xml";

        /// <summary>The FDT document with the named element and the given attributes (null values left out).</summary>
        public static string Xml(string element, params object[] nameValuePairs)
        {
            var xml = new XElement(XName.Get(element, Namespace));
            for (int i = 0; i + 1 < nameValuePairs.Length; i += 2)
            {
                xml.SetAttributeValue((string)nameValuePairs[i], nameValuePairs[i + 1]);
            }
            return new XElement(XName.Get("FDT", Namespace), xml).ToString(SaveOptions.DisableFormatting);
        }

        /// <summary>The element of an FDT document (its first child; the root itself when it has none).</summary>
        public static XElement Element(string xml)
        {
            XElement root = XElement.Parse(xml);
            return root.FirstNode is XElement element ? element : root;
        }

        /// <summary>A communication reference as the SimBus1 XML writes it.</summary>
        public static string Reference(Guid communicationReference)
        {
            return communicationReference.ToString("B");
        }
    }
}
