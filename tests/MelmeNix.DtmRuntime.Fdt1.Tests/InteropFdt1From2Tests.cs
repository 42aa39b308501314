using System.Xml;
using Fdt.Dtm;
using MelmeNix.DtmInterop.Fdt1From2;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    /// <summary>The FDT1-from-2 interop (025): an FDT 2 DTM's information presented as FDT 1.2 DTM information.</summary>
    public class InteropFdt1From2Tests
    {
        [Fact]
        public void Fdt2DtmInformation_BecomesFdt12DtmInfo()
        {
            DtmInfo dtmInfo = new SimDtmInfoBuilder().GetDtmInfo();
            var deviceType = (DeviceTypeInfo)SimDtmInfoBuilder.CreateDeviceType();

            string xml = DtmInfoTransformer.CreateDtmInfoXml(dtmInfo, deviceType);

            var document = new XmlDocument();
            document.LoadXml(xml);
            var ns = new XmlNamespaceManager(document.NameTable);
            ns.AddNamespace("f", "http://www.fdt-jig.org/2005/FDT");
            ns.AddNamespace("xs", "http://www.w3.org/2001/XMLSchema");
            var dtm = (XmlElement)document.SelectSingleNode("/f:DTMInfo/f:Descriptor/xs:DTM", ns);
            Assert.Equal("SimDtmFdt2", dtm.GetAttribute("Name"));
            Assert.Equal("Simulation", dtm.GetAttribute("Manufacturer"));
            var type = (XmlElement)document.SelectSingleNode("/f:DTMInfo/f:Descriptor/f:SchemaData/xs:Device/xs:DTM", ns);
            Assert.Equal("Simulated pressure transmitter", type.GetAttribute("Name"));
            var protocol = (XmlElement)document.SelectSingleNode("//xs:BusCategories/xs:Protocol", ns);
            Assert.Equal(SimCommunicationChannel.SimBusProtocolId.ToString("D").ToUpperInvariant(), protocol.GetAttribute("RefId"));
        }
    }
}
