/*
 * Pins the persistence rules of project data by writing through the runtime and reading the stored
 * files back, or by writing files by hand and opening them through the runtime. SavedProject
 * builds and saves a two-node project, and RecordFile maps a project name plus optional subfolders
 * to the engineering.bin path below the fixture's database folder. Tests decode those files with
 * the 3.1.0 data classes, or overwrite them with older layouts made by FirstTopologyLayout or
 * Format300 and reopen the project. Other tests feed hand-built streams straight to the data
 * classes. OldRuntimeAssemblyBinder makes BinaryFormatter name the runtime's types as the 3.0.0
 * runtime did.
 */
using System;
using System.IO;
using System.Linq;
using Fdt;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Persistence.Version310;
using MmSoftware.BinarySerialization;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.Runtime.Tests
{
    /// <summary>
    /// The rules of the project data: project and topology data are written in the 3.1.0 stream format (035's
    /// readers read them back), older layouts are read, newer or foreign data is refused.
    /// </summary>
    public class PersistenceRuleTests
    {
        /// <summary>
        /// Every topology link in these tests uses the simulated bus master's SimBus channel.
        /// </summary>
        private const string Channel = SimBusChannel.ChannelId;

        /// <summary>A project with a master and a device below it, saved and closed; returns the two ids.</summary>
        private static (string master, string device) SavedProject(RuntimeFixture fixture, string name)
        {
            // The catalog must be updated before TypeInfo can find the two device types. DTMs
            // enter the project's list before they are placed in the topology, and the project is
            // saved before it is disposed, so its records are on disk when the caller reads or
            // overwrites them.
            IDTMCatalog catalog = fixture.UpdatedCatalog();
            IFrameProject project = fixture.Frame.CreateProject(name, fixture.Environment, fixture.Environment);
            string master = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimBusDtmInfoBuilder.BusMasterTypeId)).DTMID;
            string device = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimDtmInfoBuilder.DeviceTypeId)).DTMID;
            project.Topology.AddDTM(master, null, null, true);
            project.Topology.AddDTM(device, master, Channel, true);
            project.SaveProject(true);
            project.DisposeRequest(true);
            catalog.Dispose();
            return (master, device);
        }

        private static string RecordFile(RuntimeFixture fixture, string project, params string[] path)
        {
            // Builds the path Folder/database/projects/<project>/<path...>/engineering.bin. For
            // example, RecordFile(f, "Old", "topology", id) gives
            // .../projects/Old/topology/<id>/engineering.bin, and passing no path gives the
            // project's own record.
            return Path.Combine(new[] { fixture.Folder, "database", "projects", project }.Concat(path).Concat(new[] { "engineering.bin" }).ToArray());
        }

        [Fact]
        public void ProjectAndTopologyData_AreWrittenInThe310StreamFormat()
        {
            using (var fixture = new RuntimeFixture())
            {
                var (master, device) = SavedProject(fixture, "Format");

                var projectData = new ProjectEngineeringData();
                // The project's own record lists the root nodes, and only the master is a root.
                projectData.Deserialize(File.ReadAllBytes(RecordFile(fixture, "Format")));
                Assert.Equal(new[] { master }, projectData.RootNodes);

                var deviceNode = new TopologyNodeEngineeringData();
                // Each topology node has its own record in the topology/<node id> folder. The
                // device's record holds its node type, its id, the master as its parent and the
                // SimBus channel it sits in.
                deviceNode.Deserialize(File.ReadAllBytes(RecordFile(fixture, "Format", "topology", device)));
                Assert.Equal(device, deviceNode.NodeId);
                Assert.Equal(TopologyNodeType.DTMNode, deviceNode.Type);
                Assert.Equal(new[] { master }, deviceNode.ParentNodes);
                Assert.Equal(new[] { Channel }, deviceNode.ChannelIDs);

                var masterNode = new TopologyNodeEngineeringData();
                masterNode.Deserialize(File.ReadAllBytes(RecordFile(fixture, "Format", "topology", master)));
                // The master's record holds the reverse link, with the device as its only child.
                Assert.Equal(new[] { device }, masterNode.ChildNodes);
            }
        }

        /// <summary>
        /// A DTM that is in the project's DTM list but was never added to the topology gets no
        /// record under topology. The project still opens with that DTM listed and zero topology
        /// nodes.
        /// </summary>
        [Fact]
        public void ADtmOutsideTheTopology_LeavesNoTopologyRecord_AndTheProjectOpens()
        {
            using (var fixture = new RuntimeFixture())
            {
                IDTMCatalog catalog = fixture.UpdatedCatalog();
                IFrameProject project = fixture.Frame.CreateProject("Loose", fixture.Environment, fixture.Environment);
                string loose = project.DTMs.AddDtm(fixture.TypeInfo(catalog, SimDtmInfoBuilder.DeviceTypeId)).DTMID;
                project.SaveProject(true);
                project.DisposeRequest(true);
                catalog.Dispose();

                Assert.False(File.Exists(RecordFile(fixture, "Loose", "topology", loose)));
                IFrameProject reopened = fixture.Frame.OpenProject("Loose", fixture.Environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, fixture.Environment);
                Assert.True(reopened.DTMs.Contains(loose));
                Assert.Equal(0, reopened.Topology.AllNodes.Count());
                reopened.DisposeRequest(true);
            }
        }

        [Fact]
        public void PersistedCustomAttributes_AreReadBack_WhenTheProjectIsOpenedAgain()
        {
            using (var fixture = new RuntimeFixture())
            {
                // No catalog is needed here. The project holds only a custom attribute, which is
                // saved and read back by its key.
                IFrameProject project = fixture.Frame.CreateProject("Custom", fixture.Environment, fixture.Environment);
                project.CustomAttributes.Add("Plant", "Hall 2", true);
                project.SaveProject(true);
                project.DisposeRequest(true);

                IFrameProject reopened = fixture.Frame.OpenProject("Custom", fixture.Environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, fixture.Environment);
                Assert.Equal("Hall 2", reopened.CustomAttributes["Plant"]);
                reopened.DisposeRequest(true);
            }
        }

        [Fact]
        public void OlderProject_WithTheFirstTopologyLayout_IsOpened_ChannelIdsServingAsLabels()
        {
            using (var fixture = new RuntimeFixture())
            {
                var (master, device) = SavedProject(fixture, "Old");

                // The device's topology record as an older runtime wrote it: layout version 1, no channel labels.
                File.WriteAllBytes(RecordFile(fixture, "Old", "topology", device), FirstTopologyLayout(device, master, Channel));

                // The version 1 record carries no channel labels, so reading it must fall back to
                // the channel id. Both GetCommChannelID and GetCommChannelLabel then return the
                // SimBus channel id.
                IFrameProject project = fixture.Frame.OpenProject("Old", fixture.Environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, fixture.Environment);
                ITopologyNode node = project.Topology.AllNodes[device];
                Assert.Equal(master, node.ParentNodes.Single().NodeID);
                Assert.Equal(Channel, node.GetCommChannelID(master));
                Assert.Equal(Channel, node.GetCommChannelLabel(master));
                project.DisposeRequest(true);
            }
        }

        [Fact]
        public void OlderProject_OfFormat300_IsOpened()
        {
            using (var fixture = new RuntimeFixture())
            {
                var (master, device) = SavedProject(fixture, "Old300");

                // Project and topology data as the 3.0.0 runtime wrote them (binary formatter layout).
                File.WriteAllBytes(RecordFile(fixture, "Old300"), Format300(1, 1, Strings(master)));
                // The master's record has an empty channel list and its own id, with the device in
                // the first id list and an empty second list. The device's record below mirrors
                // it, with the SimBus channel and with the master in the second list.
                File.WriteAllBytes(RecordFile(fixture, "Old300", "topology", master),
                    Format300(MelmeNix.DtmRuntime.Data.TopologyNodeType.DTMNode, 1, new System.Collections.Generic.List<string>(), master, Strings(device), Strings()));
                File.WriteAllBytes(RecordFile(fixture, "Old300", "topology", device),
                    Format300(MelmeNix.DtmRuntime.Data.TopologyNodeType.DTMNode, 1, new System.Collections.Generic.List<string> { Channel }, device, Strings(), Strings(master)));

                // Opening must recognise the binary formatter layout and take the master as the
                // only root from the project record written above.
                IFrameProject project = fixture.Frame.OpenProject("Old300", fixture.Environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, fixture.Environment);
                Assert.Equal(master, project.Topology.RootNodes.Single().NodeID);
                ITopologyNode node = project.Topology.AllNodes[device];
                Assert.Equal(master, node.ParentNodes.Single().NodeID);
                // The 3.0.0 records give only channel ids, so the label read back is the channel
                // id itself.
                Assert.Equal(Channel, node.GetCommChannelLabel(master));

                project.DisposeRequest(true);
            }
        }

        [Fact]
        public void DtmDataOfFormat300_WithAnOlderItemVersion_IsRead()
        {
            using (var stream = new MemoryStream())
            {
                // A DTM item of version 4 (before FDT 2 support: no FDT 2 address list), then its FDT 1.2 type information.
                var formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter { Binder = new OldRuntimeAssemblyBinder() };
                // The surrogates apply only while the selector is set, around the BusAddress array
                // and the first FDTVersion. Every other value goes through the plain formatter.
                var surrogates = new System.Runtime.Serialization.SurrogateSelector();
                surrogates.AddSurrogate(typeof(BusAddress), formatter.Context, new ObfuscationDeserializationHelper());
                surrogates.AddSurrogate(typeof(FDTVersion), formatter.Context, new ObfuscationDeserializationHelper());
                // The stream lists the item's values in order: item version 4, two id strings, the
                // category, the bus addresses and the FDT version. These are followed by the type
                // information's category, ProgId, device type XML and FDT version.
                formatter.Serialize(stream, 4);
                formatter.Serialize(stream, "DTM-1");
                formatter.Serialize(stream, "TT-1");
                formatter.Serialize(stream, Fdt.Dtm.DtmCategory.Device);
                formatter.SurrogateSelector = surrogates;
                formatter.Serialize(stream, new[] { new BusAddress("<BusInformation/>", "5") });
                formatter.Serialize(stream, FDTVersion.FdtVersion12);
                formatter.SurrogateSelector = null;
                formatter.Serialize(stream, Fdt.Dtm.DtmCategory.Device);
                formatter.Serialize(stream, "Sim.DeviceDtm");
                formatter.Serialize(stream, "<DtmDeviceType/>");
                formatter.Serialize(stream, FDTVersion.FdtVersion12);

                var data = new MelmeNix.Runtime.Persistence.Version300.DtmEngineeringData();
                // Deserialize reads the values back in that order. With item version 4, the
                // address list goes unread and comes back empty, and the FDT 1.2 type information
                // yields an Fdt12XTypeInfoProvider.
                data.Deserialize(stream.ToArray());

                Assert.Equal("5", data.DeviceBusAddress.Single().BusAddressString);
                Assert.Empty(data.AddressInfoList);
                Assert.Equal(FDTVersion.FdtVersion12, data.FdtVersion);
                var typeInfo = Assert.IsType<MelmeNix.Runtime.Persistence.Version300.TypeInfoProviders.Fdt12XTypeInfoProvider>(data.DeviceTypeInfo);
                Assert.Equal("Sim.DeviceDtm", typeInfo.DtmProgId);
            }
        }

        /// <summary>
        /// Builds the StringCollection used for the id lists of the 3.0.0 layout. Called with no
        /// items, it returns an empty collection, not null.
        /// </summary>
        private static System.Collections.Specialized.StringCollection Strings(params string[] items)
        {
            var strings = new System.Collections.Specialized.StringCollection();
            strings.AddRange(items);
            return strings;
        }

        /// <summary>
        /// Writes each value in turn into one stream through one BinaryFormatter that uses the old
        /// assembly binder. The bytes are the values back to back, to be read one by one in the
        /// same order.
        /// </summary>
        private static byte[] Format300(params object[] values)
        {
            using (var stream = new MemoryStream())
            {
                var formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter { Binder = new OldRuntimeAssemblyBinder() };
                foreach (object value in values)
                {
                    formatter.Serialize(stream, value);
                }

                return stream.ToArray();
            }
        }

        [Fact]
        public void NewerOrForeignData_IsRefused()
        {
            // This group has the expected name DataVersionNumber but item version 2, so it is
            // newer data and must be refused. The second group carries a different name and stands
            // for foreign data.
            var newer = new StreamItemGroup("DataVersionNumber", new[] { new VersionedItem(new ValueSerializer<string>(), 2) }).SerializeToBytes();
            Assert.Throws<EngineeringDataReadException>(() => new ProjectEngineeringData().Deserialize(newer));

            var foreign = new StreamItemGroup("SomethingElse", new[] { new VersionedItem(new ValueSerializer<string>(), 1) }).SerializeToBytes();
            Assert.Throws<EngineeringDataReadException>(() => new ProjectEngineeringData().Deserialize(foreign));
        }

        /// <summary>
        /// A TypeInfo subclass declared in the test assembly, under the same data contract
        /// namespace as the library's types. It shows that a type outside the list of bound types
        /// is refused on reading.
        /// </summary>
        [System.Runtime.Serialization.DataContract(Namespace = "http://fdt.org/Fdt")]
        public class ForeignTypeInfo : Fdt.Dtm.TypeInfo
        {
        }

        [Fact]
        public void StoredValueTypes_AreBoundThroughTheWhiteList()
        {
            // Writes one value with StreamItemValue, rewinds the stream, and reads the value back
            // from the start with a fresh MmBinaryFormatter.
            Func<Fdt.Dtm.TypeInfo, Fdt.Dtm.TypeInfo> readBack = value =>
            {
                using (var stream = new MemoryStream())
                {
                    new StreamItemValue<Fdt.Dtm.TypeInfo>(value).Serialize(new MmBinaryFormatter(), stream);
                    stream.Position = 0;
                    var item = new StreamItemValue<Fdt.Dtm.TypeInfo>();
                    item.Deserialize(new MmBinaryFormatter(), stream);
                    return item.GetValue();
                }
            };

            Assert.IsType<Fdt.Dtm.DeviceTypeInfo>(readBack(new Fdt.Dtm.DeviceTypeInfo { ProductName = "PT" }));
            // DeviceTypeInfo comes back as its own type, while ForeignTypeInfo ends in an
            // InvalidOperationException.
            Assert.Throws<InvalidOperationException>(() => readBack(new ForeignTypeInfo()));
        }

        /// <summary>A DTM node's data in the first (inline) 3.1.0 layout, without the channel labels of version 2.</summary>
        private static byte[] FirstTopologyLayout(string nodeId, string parentId, string channelId)
        {
            using (var stream = new MemoryStream())
            {
                // Writes the group header by hand, first the name DataVersionNumber and then
                // version 1. The node's fields follow in the first layout's order: type, id, an
                // empty list, the parent list, the channel list, an empty string and an empty
                // BusCategory array.
                var formatter = new MmBinaryFormatter();
                formatter.Serialize(stream, "DataVersionNumber");
                formatter.Serialize(stream, 1);
                new SafeStreamValue<TopologyNodeType>(TopologyNodeType.DTMNode).Serialize(formatter, stream);
                new SafeStreamValue<string>(nodeId).Serialize(formatter, stream);
                new ValueSerializer<string>().Serialize(formatter, stream);
                var parents = new ValueSerializer<string>();
                parents.Add(parentId);
                parents.Serialize(formatter, stream);
                var channels = new ValueSerializer<string>();
                channels.Add(channelId);
                channels.Serialize(formatter, stream);
                new SafeStreamValue<string>(string.Empty).Serialize(formatter, stream);
                new StreamItemValue<BusCategory[]>(new BusCategory[0]).Serialize(formatter, stream);
                return stream.ToArray();
            }
        }

        /// <summary>Writes the runtime's types under the assembly the 3.0.0 runtime had ("RuntimeFrame").</summary>
        private sealed class OldRuntimeAssemblyBinder : System.Runtime.Serialization.SerializationBinder
        {
            /// <summary>
            /// Types from the runtime frame's assembly are written under the 3.0.0 RuntimeFrame
            /// assembly name, and all other types keep their real assembly name. The type name is
            /// always the full name.
            /// </summary>
            public override void BindToName(Type serializedType, out string assemblyName, out string typeName)
            {
                typeName = serializedType.FullName;
                assemblyName = serializedType.Assembly == typeof(IRuntimeFrame).Assembly
                    ? "RuntimeFrame, Version=3.0.0.0, Culture=neutral, PublicKeyToken=ffa0f8a804da1931"
                    : serializedType.Assembly.FullName;
            }

            /// <summary>
            /// Resolves a type from the type and assembly names exactly as they were written. In
            /// these tests, the binder is only used for writing.
            /// </summary>
            public override Type BindToType(string assemblyName, string typeName)
            {
                return Type.GetType(typeName + ", " + assemblyName);
            }
        }
    }
}
