/*
 * Runs xUnit tests of the runtime's jobs, each in its own RuntimeFixture that is disposed when the
 * test ends. The jobs are: starting the frame with an FDT version setting; updating, querying and
 * saving the catalog; refusing a catalog save while a foreign user holds the record lock; matching
 * a found device identification; and saving and reopening a project with DTMs and topology.
 * Restart keeps the fixture's folder database, so a frame started later reads what the earlier
 * frame saved. Catalogs and projects are disposed explicitly before the fixture ends.
 */
using System.Linq;
using Fdt;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.Runtime.Tests
{
    /// <summary>One test per job of the runtime, driven through the runtime frame as ApiSamples.cs does.</summary>
    public class JobTests
    {
        /// <summary>
        /// The frame starts with its settings: it loads the runtimes of the enabled FDT versions (numbers it does not
        /// know are dropped) and they search the DTM folder the settings name; a frame whose settings leave no known
        /// version has no version runtime and shows none of the saved catalog's device types.
        /// </summary>
        [Fact]
        public void RuntimeFrame_StartsWithItsSettings_LoadingTheEnabledFdtVersionsOnly()
        {
            // The enabled versions are given as "0, 2/7". The assertion below expects both
            // installed device types, so version 2 is taken from this list despite the other
            // entries and separators.
            using (var fixture = new RuntimeFixture("0, 2/7"))
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                Assert.Equal(2, catalog.DeviceTypeQuery(string.Empty, string.Empty).Length);
                // The catalog is saved so that the restarted frame has a stored catalog to read.
                catalog.Save();
                catalog.Dispose();

                // The restart keeps the same database. "0 7" leaves no known version, so the saved
                // device types stay hidden although they were written.
                fixture.Restart("0 7");
                IDTMCatalog saved = fixture.Frame.GetDTMCatalog(DataAccessModeEnum.read, fixture.Environment);
                Assert.Empty(saved.DeviceTypeQuery(string.Empty, string.Empty));
                saved.Dispose();
            }
        }

        /// <summary>
        /// Updates the catalog, checks which device types require or offer SimBus, and saves the
        /// catalog. It then reads the catalog back in a frame restarted with version 2.
        /// </summary>
        [Fact]
        public void Catalog_IsUpdatedFromTheInstalledDtms_SavedAndQueried()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                // The same protocol id selects different DTMs depending on CategoryType. The
                // device's type requires the SimBus communicator, and the master's type supports
                // it.
                var requiring = catalog.DeviceTypeByProtocolQuery(new BusCategory(SimCommunicationChannel.SimBusProtocolId, "SimBus", BusCategory.CategoryType.RequiredCommunicator));
                Assert.Equal(SimDtmInfoBuilder.DeviceTypeId, requiring.Single().Id);
                var offering = catalog.DeviceTypeByProtocolQuery(new BusCategory(SimCommunicationChannel.SimBusProtocolId, "SimBus", BusCategory.CategoryType.SupportedCommunicator));
                Assert.Equal(SimBusDtmInfoBuilder.BusMasterTypeId, offering.Single().Id);
                // The query string filters on the Name field, and exactly one entry matches it:
                // the bus master.
                Assert.Single(catalog.DeviceTypeQuery("Name = 'Simulated bus master'", string.Empty));
                catalog.Save();
                catalog.Dispose();

                // A frame started later reads the saved catalog.
                fixture.Restart("2");
                IDTMCatalog saved = fixture.Frame.GetDTMCatalog(DataAccessModeEnum.read, fixture.Environment);
                // The saved catalog holds one DTM info entry per installed DTM, which makes two
                // here.
                Assert.Equal(2, saved.DTMInfoQuery(string.Empty, string.Empty).Length);
                IDeviceTypeInfoEntry master = saved.DeviceTypeQuery(string.Empty, string.Empty).Single(e => e.Id == SimBusDtmInfoBuilder.BusMasterTypeId);
                Assert.Equal(Fdt.Dtm.DtmCategory.Communication, master.DTMType);
                Assert.Equal(SimCommunicationChannel.SimBusProtocolId, master.SupportedProtocols.Single().ProtocolId);
                // The master's FDT version is read back as major version 2, the version enabled
                // for this frame.
                Assert.Equal(2, master.FdtVersion.Major);
                saved.Dispose();
            }
        }

        /// <summary>While another user holds the catalog's record, saving the catalog fails and writes nothing.</summary>
        [Fact]
        public void Catalog_IsNotSaved_WhileAnotherUserHoldsItsRecord()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                // Locks the catalog's record directly in the folder database under a different
                // user name. The lock must succeed for the rest of the test to mean anything.
                Assert.True(fixture.Database.GetDtmCatalogRecord().Lock(new UserInformation { UserName = "Other user" }, out UserInformation owner));

                // The save must throw the lock exception and leave no catalog.xml in the
                // database's catalog folder.
                Assert.Throws<MelmeNix.Runtime.Exceptions.DBAdapterRecordLockException>(() => catalog.Save());
                Assert.False(System.IO.File.Exists(System.IO.Path.Combine(fixture.Database.RootFolder, "catalog", "catalog.xml")));
                catalog.Dispose();
            }
        }

        /// <summary>
        /// The catalog, updated from the installed DTMs, holds their device identifications: a device found on the
        /// SimBus that identifies as the simulated transmitter is matched to the transmitter's device type, a foreign
        /// device type to none.
        /// </summary>
        [Fact]
        public void Catalog_MatchesTheDeviceTypeOfAFoundDeviceIdentification()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                // The found device carries the transmitter's type ident, so the single result
                // points to the transmitter's device type.
                MatchingDeviceResult match = catalog.DeviceTypesMatchingDeviceIdentQuery(new FoundDevice(SimDtmInfoBuilder.DeviceTypeIdent), true).Single();
                Assert.Equal(SimDtmInfoBuilder.DeviceTypeId, match.DeviceType.Id);
                // An unknown type id still yields exactly one result, rated Unsuitable and with no
                // device type.
                MatchingDeviceResult foreign = catalog.DeviceTypesMatchingDeviceIdentQuery(new FoundDevice("OTHER-PT"), true).Single();
                Assert.Equal(ResultRatingEnum.Unsuitable, foreign.ResultRating);
                Assert.Null(foreign.DeviceType);
                catalog.Dispose();
            }
        }

        /// <summary>
        /// Builds a project with the master as root and the device in the master's SimBus channel,
        /// then saves and closes it. It reopens the project read-write and checks the DTM count,
        /// type name, tag, roots, the parent link and the child link.
        /// </summary>
        [Fact]
        public void Project_WithDtmsAndTopology_IsSavedAndOpenedAgain()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                IFrameProject project = fixture.Frame.CreateProject("Plant", fixture.Environment, fixture.Environment);
                IDTMListItem master = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimBusDtmInfoBuilder.BusMasterTypeId));
                IDTMListItem device = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimDtmInfoBuilder.DeviceTypeId));
                project.Topology.AddDTM(master.DTMID, null, null, true);
                // The device is added below the master in the SimBus channel, which gives the one
                // parent/child link that must survive the save.
                project.Topology.AddDTM(device.DTMID, master.DTMID, SimBusChannel.ChannelId, true);
                project.SaveProject(true);
                project.DisposeRequest(true);
                catalog.Dispose();

                IFrameProject reopened = fixture.Frame.OpenProject("Plant", fixture.Environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, fixture.Environment);
                Assert.NotNull(reopened);
                Assert.Equal(2, reopened.DTMs.Count());
                Assert.Equal("Simulated pressure transmitter", reopened.DTMs[device.DTMID].DTMTypeInfo.Name);
                Assert.Equal(device.TAG, reopened.DTMs[device.DTMID].TAG);
                Assert.Equal(new[] { master.DTMID }, reopened.Topology.RootNodes.Select(n => n.NodeID));
                ITopologyNode deviceNode = reopened.Topology.AllNodes[device.DTMID];
                Assert.Equal(master.DTMID, deviceNode.ParentNodes.Single().NodeID);
                // The link is checked from both sides: the device's channel toward the master, and
                // the master's children in that channel.
                Assert.Equal(SimBusChannel.ChannelId, deviceNode.GetCommChannelID(master.DTMID));
                Assert.Equal(device.DTMID, reopened.Topology.AllNodes[master.DTMID].GetChildrenInChannel(SimBusChannel.ChannelId).Single().NodeID);
                reopened.DisposeRequest(true);
            }
        }

        /// <summary>The identification a device found on the SimBus reports.</summary>
        private sealed class FoundDevice : IGeneralDeviceIdentificationInfo
        {
            /// <summary>
            /// Fills the protocol, manufacturer, type, hardware and software revision, and bus
            /// protocol version. Only the device type id comes from the caller, so the two matching
            /// cases above differ in it alone.
            /// </summary>
            public FoundDevice(string deviceType)
            {
                ProtocolID = new SimpleIdentAttribute(WellKnownIdentAttributeNames.ProtocolId, SimCommunicationChannel.SimBusProtocolId.ToString());
                IdManufacturer = new SimpleIdentAttribute(WellKnownIdentAttributeNames.ManufacturerId, SimDtmInfoBuilder.ManufacturerId);
                IdType = new SimpleIdentAttribute(WellKnownIdentAttributeNames.DeviceTypeId, deviceType);
                IdHardwareRevision = new SimpleIdentAttribute(WellKnownIdentAttributeNames.HardwareRevision, "1");
                IdSoftwareRevision = new SimpleIdentAttribute(WellKnownIdentAttributeNames.SoftwareRevision, "1.0");
                IdBusProtocolVersion = new SimpleIdentAttribute(WellKnownIdentAttributeNames.BusProtocolVersion, string.Empty);
            }

            public SimpleIdentAttribute ProtocolID { get; set; }
            /// <summary>
            /// The properties the constructor does not set stay null.
            /// </summary>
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
}
