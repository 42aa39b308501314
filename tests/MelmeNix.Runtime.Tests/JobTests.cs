using System;
using System.Linq;
using MelmeNix.Runtime.Tests.TestRuntime;
using Xunit;

namespace MelmeNix.Runtime.Tests
{
    /// <summary>One test per job of the runtime, driven through the runtime frame as ApiSamples.cs does.</summary>
    public class JobTests
    {
        [Fact]
        public void RuntimeFrame_StartsWithItsSettings_AndWithoutVersionRuntimesHasAnEmptyCatalog()
        {
            using (var fixture = new RuntimeFixture(withTestRuntime: false))
            {
                Assert.Equal(Environment.UserName, fixture.Frame.UserInfo.UserName);
                Assert.NotNull(fixture.Frame.RuntimeFactory);

                IDTMCatalog catalog = fixture.UpdatedCatalog();
                Assert.Empty(catalog.DeviceTypeQuery(string.Empty, string.Empty));
                Assert.Empty(catalog.ProtocolQuery(string.Empty, string.Empty));
                catalog.Dispose();
            }
        }

        [Fact]
        public void Catalog_IsUpdatedFromTheInstalledDtms_SavedAndQueried()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                Assert.Equal(4, catalog.DeviceTypeQuery(string.Empty, string.Empty).Length);
                Assert.Equal(2, catalog.ProtocolQuery(string.Empty, string.Empty).Length);
                Assert.Single(catalog.DTMInfoQuery(string.Empty, string.Empty));

                // Device types by protocol: the two that need the test bus, and the master that offers it.
                var requiring = catalog.DeviceTypeByProtocolQuery(new Fdt.BusCategory(TestDeviceTypes.TestBus.ProtocolId, TestDeviceTypes.TestBus.Name, Fdt.BusCategory.CategoryType.RequiredCommunicator));
                Assert.Equal(new[] { TestDeviceTypes.Gateway.Id, TestDeviceTypes.Device.Id }.OrderBy(g => g), requiring.Select(e => e.Id).OrderBy(g => g));
                var offering = catalog.DeviceTypeByProtocolQuery(new Fdt.BusCategory(TestDeviceTypes.TestBus.ProtocolId, TestDeviceTypes.TestBus.Name, Fdt.BusCategory.CategoryType.SupportedCommunicator));
                Assert.Equal(TestDeviceTypes.Master.Id, offering.Single().Id);
                Assert.Single(catalog.DeviceTypeQuery("Name = 'Test gateway'", string.Empty));

                catalog.Save();
                catalog.Dispose();

                // A catalog got later reads the saved one.
                IDTMCatalog saved = fixture.Frame.GetDTMCatalog(DataAccessModeEnum.read, fixture.Environment);
                Assert.Equal(4, saved.DeviceTypeQuery(string.Empty, string.Empty).Length);
                var gateway = saved.DeviceTypeQuery(string.Empty, string.Empty).Single(e => e.Id == TestDeviceTypes.Gateway.Id);
                Assert.Equal(Fdt.Dtm.DtmCategory.Gateway, gateway.DTMType);
                Assert.Equal(TestDeviceTypes.SubBus.ProtocolId, gateway.SupportedProtocols.Single().ProtocolId);
                Assert.Equal(3, gateway.FdtVersion.Major);
                saved.Dispose();
            }
        }

        [Fact]
        public void Catalog_FindsTheDeviceTypesMatchingADeviceIdentification()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                var scanned = new ScannedDevice(TestDeviceTypes.TestBus.ProtocolId, TestDeviceType.IdentManufacturer, "0x07");

                MatchingDeviceResult[] results = catalog.DeviceTypesMatchingDeviceIdentQuery(scanned, true);

                var match = (MatchingDeviceResultFdt1)results.First();
                Assert.Equal(ResultRatingEnum.Recommended, match.ResultRating);
                Assert.Equal(TestDeviceTypes.Device.Id, match.DeviceIdentification.DeviceTypes.Id);
                Assert.DoesNotContain(results.OfType<MatchingDeviceResultFdt1>(), r => r.DeviceIdentification?.DeviceTypes.Id == TestDeviceTypes.SubDevice.Id);
                catalog.Dispose();
            }
        }

        [Fact]
        public void Project_WithDtmsAndTopology_IsSavedAndOpenedAgain()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                IFrameProject project = fixture.Frame.CreateProject("Plant", fixture.Environment, fixture.Environment);

                IDTMListItem master = project.DTMs.AddDtm(fixture.TypeInfo(catalog, TestDeviceTypes.Master));
                IDTMListItem gateway = project.DTMs.AddDtm(fixture.TypeInfo(catalog, TestDeviceTypes.Gateway));
                IDTMListItem device = project.DTMs.AddDtm(fixture.TypeInfo(catalog, TestDeviceTypes.SubDevice));
                project.Topology.AddDTM(master.DTMID, null, null, true);
                project.Topology.AddDTM(gateway.DTMID, master.DTMID, TestDeviceTypes.ChannelId, true);
                project.Topology.AddDTM(device.DTMID, gateway.DTMID, TestDeviceTypes.ChannelId, true);
                project.SaveProject(true);
                project.DisposeRequest(true);

                IFrameProject reopened = fixture.Frame.OpenProject("Plant", fixture.Environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, fixture.Environment);
                Assert.NotNull(reopened);
                Assert.Equal(3, reopened.DTMs.Count());
                Assert.Equal(TestDeviceTypes.Gateway.Name, reopened.DTMs[gateway.DTMID].DTMTypeInfo.Name);
                Assert.Equal(gateway.TAG, reopened.DTMs[gateway.DTMID].TAG);
                Assert.Equal(new[] { master.DTMID }, reopened.Topology.RootNodes.Select(n => n.NodeID));
                ITopologyNode gatewayNode = reopened.Topology.AllNodes[gateway.DTMID];
                Assert.Equal(master.DTMID, gatewayNode.ParentNodes.Single().NodeID);
                Assert.Equal(TestDeviceTypes.ChannelId, gatewayNode.GetCommChannelID(master.DTMID));
                Assert.Equal(device.DTMID, gatewayNode.GetChildrenInChannel(TestDeviceTypes.ChannelId).Single().NodeID);
                reopened.DisposeRequest(true);
                catalog.Dispose();
            }
        }
    }

    /// <summary>What a scan found about a device, as the catalog's matching takes it.</summary>
    internal sealed class ScannedDevice : IGeneralDeviceIdentificationInfo
    {
        public ScannedDevice(Guid protocolId, string manufacturer, string type)
        {
            ProtocolID = new SimpleIdentAttribute("ProtocolID", GuidConverter.GuidToString(protocolId));
            IdManufacturer = new SimpleIdentAttribute("IdManufacturer", manufacturer);
            IdType = new SimpleIdentAttribute("IdType", type);
            IdHardwareRevision = new SimpleIdentAttribute("IdHardwareRevision", "1");
            IdSoftwareRevision = new SimpleIdentAttribute("IdSoftwareRevision", "1.0");
            IdBusProtocoll = new SimpleIdentAttribute("IdBusProtocol", "test");
            IdBusProtocolVersion = new SimpleIdentAttribute("IdBusProtocolVersion", "1");
            IdAddress = new SimpleIdentAttribute("IdAddress", "1");
            IdDeviceTag = new SimpleIdentAttribute("IdDeviceTag", "TT-101");
            IdSerialNumber = new SimpleIdentAttribute("IdSerialNumber", "4711");
            IdSupportLevel = new SimpleIdentAttribute("IdSupportLevel", string.Empty);
        }

        public SimpleIdentAttribute ProtocolID { get; set; }

        public SimpleIdentAttribute IdAddress { get; set; }

        public SimpleIdentAttribute IdBusProtocoll { get; set; }

        public SimpleIdentAttribute IdBusProtocolVersion { get; set; }

        public SimpleIdentAttribute IdManufacturer { get; set; }

        public SimpleIdentAttribute IdType { get; set; }

        public SimpleIdentAttribute IdSoftwareRevision { get; set; }

        public SimpleIdentAttribute IdDeviceTag { get; set; }

        public SimpleIdentAttribute IdHardwareRevision { get; set; }

        public SimpleIdentAttribute IdSerialNumber { get; set; }

        public SimpleIdentAttribute IdSupportLevel { get; set; }

        public ICustomIdentAttributes IdValues { get; set; }
    }
}
