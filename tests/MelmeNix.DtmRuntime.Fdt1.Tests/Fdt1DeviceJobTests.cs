/*
 * Tests drive the runtime frame from a shared fixture against simulated FDT 1.2 DTMs, which the
 * constructor deploys again for each test. Each test first updates the catalog through
 * UpdatedCatalog and picks device types by id, then builds a project and disposes it in a finally
 * block so a failed assertion leaves no project open. The data test uploads and downloads through
 * the device at bus address 7, saves, resets the device value and reopens the project, which shows
 * the value came from the saved dataset. Instance polls until the runtime has created the DTM
 * object for an item.
 */
using System;
using System.Linq;
using System.Threading;
using MelmeNix.Runtime;
using SimDtmFdt1;
using RuntimeExample;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    /// <summary>
    /// The FDT 1.2 jobs on the stand-in FDT 1.2 DTMs (stubs/SimDtmFdt1), registered as an FDT 1.2 DTM setup registers its
    /// COM classes and found by their ProgIDs: the catalog update, and a device's data through a project (online,
    /// upload, download, save, reopen).
    /// </summary>
    [Collection(Fdt1RuntimeCollection.Name)]
    public class Fdt1DeviceJobTests
    {
        /// <summary>
        /// The longest wait for a catalog update before the test fails.
        /// </summary>
        private static readonly TimeSpan Timeout = TimeSpan.FromSeconds(30);
        private readonly Fdt1RuntimeFixture fixture;

        public Fdt1DeviceJobTests(Fdt1RuntimeFixture fixture)
        {
            this.fixture = fixture;
            SimDtmFdt1Deployment.Deploy();
        }

        [Fact]
        public void CatalogUpdate_ListsTheRegisteredFdt12Dtms()
        {
            IDTMCatalog catalog = UpdatedCatalog();

            // Single fails the test if a type id is missing or listed twice.
            IDeviceTypeInfoEntry bus = catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(d => d.Id == SimBusFdt1Dtm.BusMasterTypeId);
            IDeviceTypeInfoEntry device = catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(d => d.Id == SimDeviceFdt1Dtm.DeviceTypeIdValue);
            Assert.Equal("Simulated bus master (FDT 1.2)", bus.Name);
            Assert.Equal("Simulated temperature transmitter (FDT 1.2)", device.Name);
            Assert.Equal(SimDeviceFdt1Dtm.ProgIdName, ((IDtmInfoEntryFdt1)device.DTM).ProgId);
            IProtocolEntry protocol = catalog.ProtocolQuery(string.Empty, string.Empty).Single(p => p.ProtocolId == SimBus1.ProtocolId);
            Assert.Equal(SimBus1.ProtocolName, protocol.Name);
        }

        [Fact]
        public void DeviceData_IsUploadedDownloadedAndKeptThroughSaveAndReopen()
        {
            IDTMCatalog catalog = UpdatedCatalog();
            string projectName = "FDT 1.2 device data " + Guid.NewGuid().ToString("N");
            IFrameProject project = fixture.Frame.CreateProject(projectName, fixture.Environment, fixture.Environment);
            string dtmId;
            SimFdt1Device device;
            try
            {
                // The bus master is added first and placed at the root, then the device is placed
                // under the bus master's SimBus1 channel.
                IDTMListItem busItem = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(d => d.Id == SimBusFdt1Dtm.BusMasterTypeId)));
                IDTMListItem item = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(d => d.Id == SimDeviceFdt1Dtm.DeviceTypeIdValue)));
                dtmId = item.DTMID;
                project.Topology.AddDTM(busItem.DTMID, null, null, true);
                project.Topology.AddDTM(item.DTMID, busItem.DTMID, SimBus1Channel.ChannelId, true);
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    SimDeviceFdt1Dtm dtm = Instance(item);
                    // BusAddress 7 matches SimBus1.Device(7), the simulated device the DTM
                    // reaches. Unit is set to degF on the device so the upload can be seen in the
                    // DTM.
                    dtm.Set("BusAddress", "7");
                    device = SimBus1.Device(7);
                    device.Write("Unit", "degF");
                    proxy.GoOnline(Fdt.Dtm.ConnectMode.Online);
                    Fdt2Jobs.WaitFor(() => proxy.IsOnline);

                    // With true the transfer uploads from device to DTM, so Unit becomes degF in
                    // the DTM; with false it downloads, carrying UpperRange 321 to the device.
                    Assert.True(Fdt2Jobs.Transfer(proxy, true));
                    Assert.Equal("degF", dtm.Get("Unit"));
                    dtm.Set("UpperRange", "321");
                    Assert.True(Fdt2Jobs.Transfer(proxy, false));
                    Assert.Equal("321", device.Read("UpperRange"));
                    // Waits until the proxy reports offline before the proxy is disposed.
                    proxy.GoOffline(true);
                    Fdt2Jobs.WaitFor(() => !proxy.IsOnline);
                }

                project.SaveProject(true);
            }
            finally
            {
                project.DisposeRequest(true);
            }

            // Resetting the device's UpperRange to 0 means the 321 found after reopening can only
            // have come from the saved project.
            device.Write("UpperRange", "0");
            IFrameProject reopened = fixture.Frame.OpenProject(projectName, fixture.Environment, DataAccessModeEnum.readwrite, out UserInformation[] _, fixture.Environment);
            try
            {
                IDTMListItem item = reopened.DTMs.Single(i => i.DTMID == dtmId);
                using (item.OpenDTM())
                {
                    SimDeviceFdt1Dtm dtm = Instance(item);
                    Assert.Equal("321", dtm.Get("UpperRange"));
                    Assert.Equal("degF", dtm.Get("Unit"));
                }
            }
            finally
            {
                reopened.DisposeRequest(true);
            }
        }

        /// <summary>
        /// An offline FDT 1.2 device is exported (as the frame keeps a node's data): its node carries its device type and
        /// its dataset.
        /// </summary>
        [Fact]
        public void OfflineDevice_IsExportedWithItsDeviceType()
        {
            IDTMCatalog catalog = UpdatedCatalog();
            IFrameProject project = fixture.Frame.CreateProject("FDT 1.2 export " + Guid.NewGuid().ToString("N"), fixture.Environment, fixture.Environment);
            try
            {
                IDTMListItem item = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(d => d.Id == SimDeviceFdt1Dtm.DeviceTypeIdValue)));
                project.Topology.AddDTM(item.DTMID, null, null, true);

                // The export is cast to Fdt1DtmNode. Its DtmInfoXml must name the device type and
                // its dataset must not be empty, even though the device never went online.
                var node = (Fdt.Frame.ImportExport.Fdt1DtmNode)project.DTMs.ExportDTM(item.DTMID);
                Assert.Contains("DtmDeviceType", node.DtmInfoXml);
                Assert.False(string.IsNullOrEmpty(node.Dataset));
            }
            finally
            {
                project.DisposeRequest(true);
            }
        }

        /// <summary>The topology that an FDT 1.2 DTM asks its container for: the project's root nodes as a closed node list.</summary>
        [Fact]
        public void RootNodes_AreListedInAClosedNodeList()
        {
            IDTMCatalog catalog = UpdatedCatalog();
            IFrameProject project = fixture.Frame.CreateProject("FDT 1.2 topology " + Guid.NewGuid().ToString("N"), fixture.Environment, fixture.Environment);
            try
            {
                IDTMListItem busItem = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(d => d.Id == SimBusFdt1Dtm.BusMasterTypeId)));
                project.Topology.AddDTM(busItem.DTMID, null, null, true);
                var runtimeProject = (MelmeNix.DtmRuntime.IDtmRuntimeProject)project;

                // GetChildNodes with null arguments asks for the root level. The result must name
                // the bus by its DTMID and end by closing both the nested and the outer nodes
                // elements.
                string rootNodes = new MelmeNix.DtmRuntime.Fdt1.Project.DtmTopologyCallbackManager(runtimeProject, runtimeProject).GetChildNodes(null, null);

                Assert.Contains("dtmLocation=\"" + busItem.DTMID + "\"", rootNodes);
                Assert.EndsWith("</nodes></nodes>", rootNodes);
            }
            finally
            {
                project.DisposeRequest(true);
            }
        }

        /// <summary>
        /// Subscribes to Updated before calling Update so that a quick Updated event is not missed,
        /// and fails the test after Timeout.
        /// </summary>
        private IDTMCatalog UpdatedCatalog()
        {
            IDTMCatalog catalog = fixture.Frame.GetDTMCatalog(DataAccessModeEnum.readwrite, fixture.Environment);
            using (var updated = new ManualResetEvent(false))
            {
                catalog.Events.Updated += (sender, message) => updated.Set();
                catalog.Update();
                Assert.True(updated.WaitOne(Timeout), "the catalog update did not finish");
            }

            return catalog;
        }

        /// <summary>The running stand-in DTM (the COM object) that the runtime created for a DTM of the project.</summary>
        private static SimDeviceFdt1Dtm Instance(IDTMListItem item)
        {
            SimDeviceFdt1Dtm dtm = null;
            // Takes the last instance in Instances that is a device DTM with this item's system
            // tag and is not released, so an earlier, released instance for the same item, as
            // after reopening, is skipped.
            Fdt2Jobs.WaitFor(() => (dtm = SimFdt1Dtm.Instances.OfType<SimDeviceFdt1Dtm>().LastOrDefault(d => new Guid(d.SystemTag) == item.SystemTag && !d.Released)) != null);
            return dtm;
        }


    }
}
