using System;
using System.Linq;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Tests.TestRuntime;
using Xunit;

namespace MelmeNix.Runtime.Tests
{
    /// <summary>
    /// The rules of the DTM list and topology: what may go where (Validate*), and what add, move and remove do.
    /// The test runtime's bus master takes two devices of the test bus; the gateway takes sub bus devices.
    /// </summary>
    public sealed class TopologyRuleTests : IDisposable
    {
        private const string Channel = TestDeviceTypes.ChannelId;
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

        private string Add(TestDeviceType type)
        {
            return project.DTMs.AddDtm(fixture.TypeInfo(catalog, type)).DTMID;
        }

        [Fact]
        public void DtmList_RefusesInvalidAndDuplicateIds_AndRemovesDtms()
        {
            var typeInfo = fixture.TypeInfo(catalog, TestDeviceTypes.Device);
            Assert.Throws<ArgumentException>(() => project.DTMs.AddDtm(typeInfo, "no guid"));
            string id = GuidConverter.GuidToString(Guid.NewGuid());
            project.DTMs.AddDtm(typeInfo, id);
            Assert.Throws<InvalidOperationException>(() => project.DTMs.AddDtm(typeInfo, id));
            Assert.True(project.DTMs.Contains(id));

            project.DTMs.RemoveDTM(id, false);
            Assert.False(project.DTMs.Contains(id));
            Assert.Equal(0, project.DTMs.Count());
        }

        [Fact]
        public void OnlyCommunicationDtms_AreRoots()
        {
            string master = Add(TestDeviceTypes.Master);
            string device = Add(TestDeviceTypes.Device);

            Assert.True(Topology.ValidateAddDTM(master, null, null));
            Assert.False(Topology.ValidateAddDTM(device, null, null));
            Assert.False(Topology.ValidateFitDTM(fixture.TypeInfo(catalog, TestDeviceTypes.Master), master));

            // Adding checks only children (ApiSamples validates before it adds a root).
            Topology.AddDTM(master, null, null, true);
            Assert.Equal(master, Topology.RootNodes.Single().NodeID);
            Assert.False(Topology.ValidateAddDTM(device, null, null));
        }

        [Fact]
        public void AChild_NeedsAProtocolItsParentOffers()
        {
            string master = Add(TestDeviceTypes.Master);
            string device = Add(TestDeviceTypes.Device);
            string subDevice = Add(TestDeviceTypes.SubDevice);
            Topology.AddDTM(master, null, null, true);

            Assert.True(Topology.ValidateAddDTM(device, master, Channel));
            Assert.False(Topology.ValidateAddDTM(subDevice, master, Channel));
            Assert.Throws<ArgumentException>(() => Topology.ValidateAddDTM(device, master, "NoSuchChannel"));

            Topology.AddDTM(device, master, Channel, true);
            ITopologyNode masterNode = Topology.AllNodes[master];
            Assert.Equal(device, masterNode.GetChildrenInChannel(Channel).Single().NodeID);
            Assert.Equal(Channel, Topology.AllNodes[device].GetCommChannelID(master));
        }

        [Fact]
        public void AChannel_RefusesChildrenBeyondItsCapacity()
        {
            string master = Add(TestDeviceTypes.Master);
            Topology.AddDTM(master, null, null, true);
            Topology.AddDTM(Add(TestDeviceTypes.Device), master, Channel, true);
            Topology.AddDTM(Add(TestDeviceTypes.Gateway), master, Channel, true);

            string third = Add(TestDeviceTypes.Device);
            Assert.False(Topology.ValidateAddDTM(third, master, Channel));
            Assert.Throws<TopologyValidateAddException>(() => Topology.AddDTM(third, master, Channel, true));
            Assert.Equal(2, Topology.AllNodes[master].ChildNodes.Count());
        }

        [Fact]
        public void Move_TakesADtmToAnotherParent_WhenTheDestinationValidates()
        {
            string master1 = Add(TestDeviceTypes.Master);
            string master2 = Add(TestDeviceTypes.Master);
            string gateway = Add(TestDeviceTypes.Gateway);
            string device = Add(TestDeviceTypes.Device);
            Topology.AddDTM(master1, null, null, true);
            Topology.AddDTM(master2, null, null, true);
            Topology.AddDTM(gateway, master1, Channel, true);
            Topology.AddDTM(device, master1, Channel, true);

            // The gateway's sub bus does not carry the device: the move is refused, nothing changes.
            Assert.ThrowsAny<RuntimeFrameException>(() => Topology.MoveDTM(device, master1, gateway, Channel, true));
            Assert.Equal(master1, Topology.AllNodes[device].ParentNodes.Single().NodeID);

            Topology.MoveDTM(device, master1, master2, Channel, true);
            Assert.Equal(master2, Topology.AllNodes[device].ParentNodes.Single().NodeID);
            Assert.Single(Topology.AllNodes[master1].ChildNodes);
            Assert.Equal(device, Topology.AllNodes[master2].GetChildrenInChannel(Channel).Single().NodeID);
        }

        [Fact]
        public void Remove_TakesTheDtmOutOfTheTopology_ButNotABusyOne()
        {
            string master = Add(TestDeviceTypes.Master);
            string device = Add(TestDeviceTypes.Device);
            Topology.AddDTM(master, null, null, true);
            Topology.AddDTM(device, master, Channel, true);

            TestContainer.BusyDtms.Add(GuidConverter.StringToGuid(device));
            try
            {
                Assert.False(Topology.ValidateRemoveDTM(device, master));
                Assert.Throws<TopologyValidateRemoveException>(() => Topology.RemoveDTM(device, master, true));
            }
            finally
            {
                TestContainer.BusyDtms.Remove(GuidConverter.StringToGuid(device));
            }

            Assert.True(Topology.ValidateRemoveDTM(device, master));
            Topology.RemoveDTM(device, master, true);
            Assert.Empty(Topology.AllNodes[master].ChildNodes);
            Assert.True(project.DTMs.Contains(device));
            Assert.Contains(TestChannel.Log, entry => entry.StartsWith("removed " + GuidConverter.StringToGuid(device)));
        }
    }
}
