/*
 * Each test builds its own project through ProjectDtm.Create and checks one part of the topology's
 * behavior. It checks which placements ValidateAddDTM accepts, and that the communication DTM's
 * channel keeps its child list in step with adds and removes. It also checks that a command
 * function of the communication DTM adds a child through the frame, and that an export reports an
 * online DTM as a node error. Results the runtime delivers later are polled with
 * ProjectDtm.WaitFor or awaited on the ExportProgress end signal.
 */
using System.Linq;
using Fdt;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt2.Tests
{
    /// <summary>
    /// Where FDT 2 DTMs may go in the topology: the communication DTM only at the root, a device only on a channel
    /// whose protocol it requires; the communication DTM's channel is told of the children added to and removed from it,
    /// and the DTM adds children itself through the frame's topology.
    /// </summary>
    [Collection(Fdt2RuntimeCollection.Name)]
    public class TopologyTests
    {
        private readonly Fdt2RuntimeFixture fixture;

        public TopologyTests(Fdt2RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void DeviceMayNotBeARootAndTheCommunicationDtmNotAChild()
        {
            using (var dtm = ProjectDtm.Create(fixture, "rules"))
            {
                // Both new items join the project's DTM list only; they are validated below but
                // never placed in the topology.
                IDTMListItem device = dtm.Project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.SimDeviceType));
                IDTMListItem bus = dtm.Project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.SimBusMasterType));

                // A device as root and a second communication DTM on the channel are refused,
                // while the same device on the channel is accepted, so the refusals come from the
                // position and not the DTM.
                Assert.False(dtm.Project.Topology.ValidateAddDTM(device.DTMID, null, null));
                Assert.False(dtm.Project.Topology.ValidateAddDTM(bus.DTMID, dtm.BusItem.DTMID, SimBusChannel.ChannelId));
                Assert.True(dtm.Project.Topology.ValidateAddDTM(device.DTMID, dtm.BusItem.DTMID, SimBusChannel.ChannelId));
            }
        }

        [Fact]
        public void ChannelIsToldOfChildrenAddedAndRemoved()
        {
            using (var dtm = ProjectDtm.Create(fixture, "children"))
            {
                IDTMListItem second = dtm.Project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.SimDeviceType));
                dtm.Project.Topology.AddDTM(second.DTMID, dtm.BusItem.DTMID, SimBusChannel.ChannelId, true);
                // The children are compared in order: the device from Create first, then the one
                // added here.
                Assert.Equal(new[] { dtm.Item.SystemTag, second.SystemTag }, dtm.SimBusDtm.Channel.Children);

                // Removing the first device from under the communication DTM leaves only the
                // second one on the channel.
                dtm.Project.Topology.RemoveDTM(dtm.Item.DTMID, dtm.BusItem.DTMID, true);
                Assert.Equal(new[] { second.SystemTag }, dtm.SimBusDtm.Channel.Children);
            }
        }

        [Fact]
        public void CommunicationDtmAddsAChildThroughTheFrame()
        {
            using (var dtm = ProjectDtm.Create(fixture, "addchild"))
            {
                // Single fails the test unless the communication DTM offers exactly one command
                // function.
                CommandFunction addDevice = dtm.BusProxy.DTMFunctions.FunctionItems.OfType<CommandFunction>().Single();

                dtm.BusProxy.ExecuteCommandFunction(addDevice, new FdtList<FunctionArgument>());

                // The function returns before the child appears, so the node's children are polled
                // until there are two; the test then takes the last child node as the added one.
                dtm.WaitFor(() => dtm.Project.Topology.AllNodes[dtm.BusItem.DTMID].ChildNodes.Count() == 2, "a second child");
                ITopologyNode added = dtm.Project.Topology.AllNodes[dtm.BusItem.DTMID].ChildNodes.Last();
                Assert.Equal(SimDtmInfoBuilder.DeviceTypeId, dtm.Project.DTMs[added.NodeID].DTMTypeInfo.ID);
                dtm.WaitFor(() => dtm.SimBusDtm.Channel.Children.Count == 2, "the channel told of the second child"); // told after the node is in the topology
            }
        }

        /// <summary>An export of offline DTMs reports a DTM that is online as a node error and leaves it out.</summary>
        [Fact]
        public void ExportOfOfflineDtmsLeavesOutAnOnlineDtm()
        {
            using (var dtm = ProjectDtm.Create(fixture, "export"))
            {
                dtm.GoOnline();
                var progress = new ExportProgress();

                // Export reports through the progress callbacks, so the test waits on Ended before
                // reading the lists.
                dtm.Project.Topology.Export(progress, dtm.Item.DTMID, false);

                Assert.True(progress.Ended.Wait(ProjectDtm.Timeout), "the export did not end");
                // The online device must appear exactly once, as an error, and no node may have
                // been exported.
                Assert.Equal(new[] { dtm.Item.DTMID }, progress.Errors);
                Assert.Empty(progress.Exported);
                dtm.GoOffline();
            }
        }

        /// <summary>
        /// Records node ids from the export callbacks and signals when the export ends; every
        /// callback returns true.
        /// </summary>
        private sealed class ExportProgress : ITopologyExportProgress
        {
            public System.Threading.ManualResetEventSlim Ended { get; } = new System.Threading.ManualResetEventSlim();

            public System.Collections.Generic.List<string> Errors { get; } = new System.Collections.Generic.List<string>();

            public System.Collections.Generic.List<string> Exported { get; } = new System.Collections.Generic.List<string>();

            public bool ExportStart(int numberOfNodesToExport) => true;

            /// <summary>
            /// The export data is ignored; only the end is signalled.
            /// </summary>
            public void ExportEnd(Fdt.Frame.ImportExport.TopologyImportExport exportData) => Ended.Set();

            public bool ExportedNode(ITopologyNode topologyNode, IDTMListItem dtmListItem, Fdt.Frame.ImportExport.DtmNode dtmExportData)
            {
                Exported.Add(topologyNode.NodeID);
                return true;
            }

            public bool ExportNodeError(ITopologyNode topologyNode, IDTMListItem dtmListItem, MelmeNix.Runtime.Exceptions.RuntimeFrameException occurredException)
            {
                Errors.Add(topologyNode.NodeID);
                return true;
            }
        }
    }
}
