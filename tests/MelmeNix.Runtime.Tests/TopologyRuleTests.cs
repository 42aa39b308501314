using System;
using System.Linq;
using MelmeNix.Runtime.Exceptions;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.Runtime.Tests
{
    /// <summary>
    /// The rules of the DTM list and topology: what may go where (Validate*), and what add, move and remove do.
    /// The stand-in bus master (a communication DTM) takes devices of the simulated bus on its channel.
    /// </summary>
    public sealed class TopologyRuleTests : IDisposable
    {
        private const string Channel = SimBusChannel.ChannelId;
        private readonly RuntimeFixture fixture = new RuntimeFixture();
        private readonly IDTMCatalog catalog;
        private readonly IFrameProject project;

        public TopologyRuleTests()
        {
            catalog = fixture.UpdatedCatalog();
            project = fixture.Frame.CreateProject("Rules", fixture.Environment, fixture.Environment);
        }

        private ITopology Topology => project.Topology;

        public void Dispose()
        {
            project.DisposeRequest(true);
            catalog.Dispose();
            fixture.Dispose();
        }

        private string AddMaster()
        {
            string master = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimBusDtmInfoBuilder.BusMasterTypeId)).DTMID;
            Topology.AddDTM(master, null, null, true);
            return master;
        }

        private string AddDevice()
        {
            return project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimDtmInfoBuilder.DeviceTypeId)).DTMID;
        }

        /// <summary>The DTM list refuses ids that are no GUID or that it has; a DTM removed from it leaves the topology too.</summary>
        [Fact]
        public void DtmList_RefusesInvalidAndDuplicateIds_AndRemovesDtmsFromTheTopologyToo()
        {
            string master = AddMaster();
            var typeInfo = fixture.TypeInfo(catalog, SimDtmInfoBuilder.DeviceTypeId);
            Assert.Throws<ArgumentException>(() => project.DTMs.AddDtm(typeInfo, "no guid"));
            string id = GuidConverter.GuidToString(Guid.NewGuid());
            project.DTMs.AddDtm(typeInfo, id);
            Assert.Throws<InvalidOperationException>(() => project.DTMs.AddDtm(typeInfo, id));
            Topology.AddDTM(id, master, Channel, true);

            project.DTMs.RemoveDTM(id, false);
            Assert.False(project.DTMs.Contains(id));
            Assert.False(Topology.AllNodes.Contains(id));
            Assert.Empty(Topology.AllNodes[master].ChildNodes);
        }

        /// <summary>A channel the parent does not have is an error; an add of a DTM that does not fit changes nothing.</summary>
        [Fact]
        public void Add_RefusesAnUnknownChannel_AndADtmThatDoesNotFit()
        {
            string master = AddMaster();
            string device = AddDevice();
            Assert.Throws<ArgumentException>(() => Topology.ValidateAddDTM(device, master, "NoSuchChannel"));

            string second = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimBusDtmInfoBuilder.BusMasterTypeId)).DTMID;
            Assert.Throws<TopologyValidateFitException>(() => Topology.AddDTM(second, master, Channel, true));
            Assert.Empty(Topology.AllNodes[master].ChildNodes);
            Assert.False(Topology.AllNodes.Contains(second));
        }

        [Fact]
        public void Move_TakesADtmToAnotherParent_WhenTheDestinationValidates()
        {
            string master1 = AddMaster();
            string master2 = AddMaster();
            string device = AddDevice();
            Topology.AddDTM(device, master1, Channel, true);

            // A communication DTM does not fit below a channel: the move is refused and it stays a root.
            Assert.ThrowsAny<RuntimeFrameException>(() => Topology.MoveDTM(master2, null, master1, Channel, true));
            Assert.Contains(Topology.RootNodes, n => n.NodeID == master2);
            Assert.Single(Topology.AllNodes[master1].ChildNodes);

            Topology.MoveDTM(device, master1, master2, Channel, true);
            Assert.Equal(master2, Topology.AllNodes[device].ParentNodes.Single().NodeID);
            Assert.Empty(Topology.AllNodes[master1].ChildNodes);
            Assert.Equal(device, Topology.AllNodes[master2].GetChildrenInChannel(Channel).Single().NodeID);
        }

        /// <summary>Removing takes a DTM (a child, or a root) out of the topology; it stays in the DTM list.</summary>
        [Fact]
        public void Remove_TakesTheDtmOutOfTheTopology_ButLeavesItInTheDtmList()
        {
            string master = AddMaster();
            string device = AddDevice();
            Topology.AddDTM(device, master, Channel, true);

            Assert.True(Topology.ValidateRemoveDTM(device, master));
            Topology.RemoveDTM(device, master, true);
            Assert.Empty(Topology.AllNodes[master].ChildNodes);
            Assert.Empty(Topology.AllNodes[device].ParentNodes);

            Topology.RemoveDTM(master, null, true);
            Assert.Empty(Topology.RootNodes);
            Assert.True(project.DTMs.Contains(device));
            Assert.True(project.DTMs.Contains(master));
        }
    }
}
