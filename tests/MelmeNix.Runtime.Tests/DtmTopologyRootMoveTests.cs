/*
 * Adds a bus master and a device DTM to a new project, both as topology roots. It then moves the
 * device below the master, giving string.Empty as the device's source parent, and checks that the
 * master became the device's only parent.
 */
using System.Linq;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.Runtime.Tests
{
    /// <summary>Moving a root DTM below a parent, the root given as an empty source parent id.</summary>
    public class DtmTopologyRootMoveTests
    {
        [Fact]
        public void Move_OfARootDtm_WithAnEmptySourceParentId_PutsItBelowTheDestination()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                IFrameProject project = fixture.Frame.CreateProject("RootMove", fixture.Environment, fixture.Environment);
                string master = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimBusDtmInfoBuilder.BusMasterTypeId)).DTMID;
                string device = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimDtmInfoBuilder.DeviceTypeId)).DTMID;
                project.Topology.AddDTM(master, null, null, true);
                project.Topology.AddDTM(device, null, null, true);

                // The source parent is string.Empty here, where AddDTM was given null for a root.
                // The target is the master's SimBus channel.
                project.Topology.MoveDTM(device, string.Empty, master, SimBusChannel.ChannelId, true);

                Assert.Equal(master, project.Topology.AllNodes[device].ParentNodes.Single().NodeID);
                // The move must also take the device out of the root list, not only add the new
                // parent link.
                Assert.DoesNotContain(project.Topology.RootNodes, n => n.NodeID == device);
                project.DisposeRequest(true);
                catalog.Dispose();
            }
        }
    }
}
