using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Xml;
using System.Xml.Linq;
using Fdt.Dtm;
using MelmeNix.DtmInterop.Fdt1From2;
using MelmeNix.Runtime;
using Ralronex.Fdt100;
using SimDtmFdt1;
using SimDtmFdt2;
using RuntimeExample;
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

    /// <summary>
    /// The FDT1-from-2 interop (025) as the FDT 1.2 runtime joins it: an FDT 1.2 device DTM (stubs/SimDtmFdt1's, which
    /// serves SimBus too) on the SimBus channel of an FDT 2 communication DTM (stubs/SimDtmFdt2) in a project, added with
    /// the topology's checks, gets the FDT 2 channel as its FDT 1.2 communication when it goes online; its connect
    /// request reaches the device at its bus address on the FDT 2 bus, transformed by the runtime's transformer manager
    /// with the installed stand-in transformer (stubs/SimTransformer), and the answer comes back through its callback;
    /// offline, the connection on the FDT 2 bus ends.
    /// </summary>
    [Collection(InteropRuntimeCollection.Name)]
    public class InteropFdt1From2ChannelTests
    {
        private readonly InteropRuntimeFixture fixture;

        public InteropFdt1From2ChannelTests(InteropRuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void Fdt1Device_ConnectsToItsDeviceThroughTheFdt2Channel()
        {
            IFrameProject project = fixture.Frame.CreateProject("Interop FDT 1 from 2 " + Guid.NewGuid().ToString("N"), fixture.Environment, fixture.Environment);
            var device = new SimDevice();
            SimBus.Attach("41", device);
            try
            {
                IDTMListItem busItem = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.DeviceType(SimBusDtmInfoBuilder.BusMasterTypeId)));
                IDTMListItem item = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.DeviceType(SimDeviceFdt1Dtm.DeviceTypeIdValue)));
                project.Topology.AddDTM(busItem.DTMID, null, null, true);
                project.Topology.AddDTM(item.DTMID, busItem.DTMID, SimBusChannel.ChannelId, true);

                using (IDTMProxy busProxy = busItem.OpenDTM())
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    ((IFdt2DTMListItem)busItem).WaitForRunningState();
                    SimDeviceFdt1Dtm dtm = null;
                    Fdt2Jobs.WaitFor(() => (dtm = SimFdt1Dtm.Instances.OfType<SimDeviceFdt1Dtm>().LastOrDefault(d => d.SystemTag != null && new Guid(d.SystemTag) == item.SystemTag && !d.Released)) != null);
                    dtm.Set("BusAddress", "41");
                    proxy.GoOnline(ConnectMode.Online);
                    Fdt2Jobs.WaitFor(() => dtm.IsOnline);
                    SimBusChannel channel = SimBusDtm.Instances.Last().Channel;
                    Assert.Equal(1, channel.ConnectionCount);

                    proxy.GoOffline(true);
                    Fdt2Jobs.WaitFor(() => channel.ConnectionCount == 0);
                }
            }
            finally
            {
                SimBus.Detach("41", device);
                project.DisposeRequest(true);
            }
        }
    }
}
