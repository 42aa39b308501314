using System;
using System.IO;
using System.Linq;
using System.Threading;
using Fdt.Dtm;
using MelmeNix.Runtime;
using RuntimeExample;
using SimDtmFdt1;
using SimDtmFdt2;
using SimTransformer;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    /// <summary>
    /// The FDT2-from-1 interop (026) as the FDT 2 runtime joins it: an FDT 2 device DTM (stubs/SimDtmFdt2, on SimBus) on
    /// the channel of an FDT 1.2 communication DTM (stubs/SimDtmFdt1's bus master, whose channel serves SimBus too) in a
    /// project, added with the topology's checks; the FDT 2 DTM reads and writes its own device (at its address on
    /// SimBus) through the FDT 1.2 channel, its requests transformed by the runtime's transformer manager with the
    /// installed stand-in transformer (stubs/SimTransformer).
    /// </summary>
    [Collection(InteropRuntimeCollection.Name)]
    public class InteropFdt2From1Tests
    {
        private readonly InteropRuntimeFixture fixture;

        public InteropFdt2From1Tests(InteropRuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void Fdt2Device_ReadsAndWritesItsDeviceThroughTheFdt1Channel()
        {
            IFrameProject project = fixture.Frame.CreateProject("Interop FDT 2 from 1 " + Guid.NewGuid().ToString("N"), fixture.Environment, fixture.Environment);
            try
            {
                IDTMListItem busItem = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.DeviceType(SimBusFdt1Dtm.BusMasterTypeId)));
                IDTMListItem item = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.DeviceType(SimDtmInfoBuilder.DeviceTypeId)));
                project.Topology.AddDTM(busItem.DTMID, null, null, true);
                project.Topology.AddDTM(item.DTMID, busItem.DTMID, SimBus1Channel.ChannelId, true);

                using (IDTMProxy busProxy = busItem.OpenDTM())
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    ((IFdt2DTMListItem)item).WaitForRunningState();
                    SimDtm dtm = SimDtm.Instances.Single(d => d.DtmSystemTag == item.SystemTag);
                    dtm.MoveTo("42");
                    proxy.GoOnline(ConnectMode.Online);
                    Fdt2Jobs.WaitFor(() => proxy.IsOnline);

                    dtm.Device.Write("Tag", "PT-ON-SIMBUS1");
                    Assert.True(Fdt2Jobs.Transfer(proxy, true));
                    dtm.Data.Set("UpperRange", "25");
                    Assert.True(Fdt2Jobs.Transfer(proxy, false));
                    proxy.GoOffline(true);
                    Fdt2Jobs.WaitFor(() => !proxy.IsOnline);

                    Assert.Equal("PT-ON-SIMBUS1", dtm.Data.Get("Tag"));
                    Assert.Equal("25", dtm.Device.Read("UpperRange"));
                }
            }
            finally
            {
                project.DisposeRequest(true);
            }
        }
    }

    /// <summary>
    /// A runtime frame started as the runtime example starts it (FDT 1.2 and FDT 2 enabled, the FDT 2 DTMs searched in a
    /// folder of this machine, no AppDomains for DTMs), after the stand-in DTMs of both versions and the stand-in protocol
    /// transformer are installed where the runtime looks for them; the DTM catalog is updated once.
    /// </summary>
    public sealed class InteropRuntimeFixture : IDisposable
    {
        private readonly bool transformerInstalled;
        private readonly string transformerFolder;

        static InteropRuntimeFixture()
        {
            MonoWpfShim.Install();
        }

        public InteropRuntimeFixture()
        {
            RootFolder = Path.Combine(Path.GetTempPath(), "MelmeNix.DtmRuntime.Fdt1.Tests", Guid.NewGuid().ToString("N"));
            // the FDT 1.2 DTMs' registry: one of the tests' own (as in Fdt1RuntimeFixture; Mono reads the path once)
            System.Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(RootFolder, "registry"));
            string dtmFolder = Path.Combine(RootFolder, "Dtms");
            Directory.CreateDirectory(dtmFolder);
            SimDtmFdt2Deployment.Deploy(dtmFolder);
            SimDtmFdt1Deployment.Deploy();
            // the transformer manager reads the FDT registry's protocol folder below the common application data (no
            // setting names it): the fixture removes the transformer there again unless it was installed before
            transformerInstalled = File.Exists(Path.Combine(SimTransformerDeployment.RegistryFolder, "SimBus1.transformer.manifest"));
            transformerFolder = SimTransformerDeployment.Deploy(SimTransformerDeployment.RegistryFolder);

            Environment = new TestEnvironment(new FolderDatabase(Path.Combine(RootFolder, "database")));
            Frame = new RuntimeFrameFactory().CreateRuntimeFrame("<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"1 2\"/>"
                + "<add key=\"AdditionalFdt2DtmPath\" value=\"" + System.Security.SecurityElement.Escape(dtmFolder) + "\"/>"
                + "<add key=\"LocalManifestRoot\" value=\"" + System.Security.SecurityElement.Escape(dtmFolder) + "\"/>"
                + "<add key=\"AppDomainCreationMode\" value=\"Off\"/>"
                + "</settings></appSettings></configuration>");
            Frame.Start(Environment, new UserInformation(), Environment);

            Catalog = Frame.GetDTMCatalog(DataAccessModeEnum.readwrite, Environment);
            using (var updated = new ManualResetEvent(false))
            {
                Catalog.Events.Updated += (sender, message) => updated.Set();
                Catalog.Update();
                updated.WaitOne(TimeSpan.FromMinutes(1));
            }
        }

        public string RootFolder { get; }

        internal TestEnvironment Environment { get; }

        public IRuntimeFrame Frame { get; }

        public IDTMCatalog Catalog { get; }

        public IDeviceTypeInfoEntry DeviceType(Guid id)
        {
            return Catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(d => d.Id == id);
        }

        public void Dispose()
        {
            try
            {
                Catalog?.Dispose();
                Frame?.DisposeRequest(true);
            }
            finally
            {
                try
                {
                    Directory.Delete(RootFolder, true);
                    if (!transformerInstalled)
                    {
                        File.Delete(Path.Combine(SimTransformerDeployment.RegistryFolder, "SimBus.transformer.manifest"));
                        File.Delete(Path.Combine(SimTransformerDeployment.RegistryFolder, "SimBus1.transformer.manifest"));
                        Directory.Delete(transformerFolder, true);
                    }
                }
                catch (IOException)
                {
                }
            }
        }
    }

    /// <summary>Runs after the other collections: the FDT 1.2 DTMs' registry is one per process.</summary>
    [CollectionDefinition(Name, DisableParallelization = true)]
    public sealed class InteropRuntimeCollection : ICollectionFixture<InteropRuntimeFixture>
    {
        public const string Name = "FDT 1.2 and FDT 2 runtimes with a protocol transformer";
    }
}
