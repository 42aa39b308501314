using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Xml.Linq;
using Fdt.Dtm;
using Microsoft.Win32;
using Ralronex.Fdt100;
using MelmeNix.Runtime;
using RuntimeExample;
using SimDtmFdt1;
using SimDtmFdt2;
using SimTransformer;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    /// <summary>
    /// The FDT2-from-1 interop (026) as the FDT 2 runtime joins it: an FDT 2 device DTM (stubs/SimDtmFdt2) on the channel of
    /// an FDT 1.2 communication DTM (stubs/SimDtmFdt1's bus master, see <see cref="InteropBusFdt1Dtm"/>) in a project; the
    /// FDT 2 DTM reads and writes the device on the FDT 1.2 bus through the FDT 1.2 channel, its requests transformed by
    /// the runtime's transformer manager with the installed stand-in transformer (stubs/SimTransformer). The two
    /// stand-in buses have protocols of their own, which one transformer serves: the device is added without the
    /// topology's protocol check.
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
                IDTMListItem busItem = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.DeviceType(InteropBusFdt1Dtm.TypeId)));
                IDTMListItem item = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.DeviceType(SimDtmInfoBuilder.DeviceTypeId)));
                project.Topology.AddDTM(busItem.DTMID, null, null, true);
                project.Topology.AddDTM(item.DTMID, busItem.DTMID, SimBus1Channel.ChannelId, false);

                using (IDTMProxy busProxy = busItem.OpenDTM())
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    ((IFdt2DTMListItem)item).WaitForRunningState();
                    SimDtm dtm = SimDtm.Instances.Single(d => d.DtmSystemTag == item.SystemTag);
                    dtm.MoveTo("42");
                    SimFdt1Device device = SimBus1.Device(42);
                    proxy.GoOnline(ConnectMode.Online);
                    InteropRuntimeFixture.WaitFor(() => proxy.IsOnline);

                    device.Write("Tag", "PT-ON-SIMBUS1");
                    Assert.True(InteropRuntimeFixture.Transfer(proxy, true));
                    dtm.Data.Set("UpperRange", "25");
                    // the device on the FDT 1.2 bus has no PV: the download stops there, after the ranges
                    InteropRuntimeFixture.Transfer(proxy, false);
                    proxy.GoOffline(true);
                    InteropRuntimeFixture.WaitFor(() => !proxy.IsOnline);

                    Assert.Equal("PT-ON-SIMBUS1", dtm.Data.Get("Tag"));
                    Assert.Equal("25", device.Read("UpperRange"));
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
        private static readonly TimeSpan Timeout = TimeSpan.FromSeconds(30);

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
            Register(typeof(InteropBusFdt1Dtm), InteropBusFdt1Dtm.ProgIdName, SimDtmFdt1Deployment.CategoryFdtDtm, SimDtmFdt1Deployment.CategoryFdtCommunication);
            Register(typeof(InteropDeviceFdt1Dtm), InteropDeviceFdt1Dtm.ProgIdName, SimDtmFdt1Deployment.CategoryFdtDtm);
            SimTransformerDeployment.Deploy(SimTransformerDeployment.RegistryFolder);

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

        /// <summary>Uploads or downloads the DTM's parameters; true when the DTM reports success in time.</summary>
        public static bool Transfer(IDTMProxy proxy, bool upload)
        {
            using (var finished = new ManualResetEvent(false))
            {
                bool success = false;
                DTMUploadFinishedEventHandler uploaded = (sender, id, ok) => { success = ok; finished.Set(); };
                DTMDownloadFinishedEventHandler downloaded = (sender, id, ok) => { success = ok; finished.Set(); };
                proxy.Events.DTMUploadFinished += uploaded;
                proxy.Events.DTMDownloadFinished += downloaded;
                try
                {
                    if (upload)
                    {
                        proxy.UploadParameters();
                    }
                    else
                    {
                        proxy.DownloadParameters();
                    }

                    return finished.WaitOne(Timeout) && success;
                }
                finally
                {
                    proxy.Events.DTMUploadFinished -= uploaded;
                    proxy.Events.DTMDownloadFinished -= downloaded;
                }
            }
        }

        public static void WaitFor(Func<bool> condition)
        {
            DateTime end = DateTime.UtcNow + Timeout;
            while (!condition())
            {
                Assert.True(DateTime.UtcNow < end, "The DTM did not get there in time.");
                Thread.Sleep(50);
            }
        }

        /// <summary>Registers a test's own FDT 1.2 DTM class as SimDtmFdt1Deployment registers the stand-in DTMs.</summary>
        private static void Register(Type type, string progId, params string[] categories)
        {
            string clsid = type.GUID.ToString("B").ToUpperInvariant();
            RegistryKey classes = System.Environment.Is64BitProcess ? Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Wow6432Node\Classes") : Registry.ClassesRoot;
            using (RegistryKey key = classes.CreateSubKey(@"CLSID\" + clsid))
            {
                key.SetValue(null, type.Name);
                key.CreateSubKey("ProgID").SetValue(null, progId);
                using (RegistryKey server = key.CreateSubKey("InprocServer32"))
                {
                    server.SetValue(null, "mscoree.dll");
                    server.SetValue("Class", type.FullName);
                    server.SetValue("Assembly", type.Assembly.FullName);
                    server.SetValue("CodeBase", new Uri(type.Assembly.Location).AbsoluteUri);
                }

                foreach (string category in categories)
                {
                    key.CreateSubKey(@"Implemented Categories\" + category).Close();
                }
            }

            classes.CreateSubKey(progId + @"\CLSID").SetValue(null, clsid);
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

    /// <summary>
    /// The stand-in FDT 1.2 bus master of stubs/SimDtmFdt1 (a device type of its own) whose channel names its protocol
    /// as the FDT 1.2 runtime reads a channel's supported protocols (BusCategories/ProtDescriptionRef of the protocol
    /// description namespace, see 037's BusCategoryTransformer); stubs/SimDtmFdt1's SimBus1Channel answers another form,
    /// which gives the channel no protocol.
    /// </summary>
    [ComVisible(true)]
    [ProgId(ProgIdName)]
    [Guid("5E1B0501-7A3C-4D2B-9F61-51D0B05000A0")]
    public class InteropBusFdt1Dtm : SimBusFdt1Dtm, IDtmChannel
    {
        public const string ProgIdName = "MelmeNix.DtmRuntime.Fdt1.Tests.InteropBusMaster";
        public static readonly Guid TypeId = new Guid("5E1B0501-7A3C-4D2B-9F61-51D0B05000A1");

        protected override Guid DeviceTypeId => TypeId;

        protected override string DeviceTypeName => "Simulated bus master (FDT 1.2, interop)";

        public new IFdtChannelCollection GetChannels()
        {
            return new Channels(new ProtocolChannel(Channel));
        }

        private sealed class Channels : IFdtChannelCollection
        {
            private readonly ProtocolChannel channel;

            public Channels(ProtocolChannel channel)
            {
                this.channel = channel;
            }

            public int Count => 1;

            public IFdtChannel get_Item(ref object pvarIndex)
            {
                return Equals(pvarIndex, 0) || Equals(pvarIndex, SimBus1Channel.ChannelId) ? channel : null;
            }

            public IEnumerator GetEnumerator()
            {
                return new[] { channel }.GetEnumerator();
            }
        }

        /// <summary>SimBus1Channel with its supported protocols in the form the runtime reads.</summary>
        private sealed class ProtocolChannel : IFdtChannel, IFdtCommunication
        {
            private readonly SimBus1Channel channel;

            public ProtocolChannel(SimBus1Channel channel)
            {
                this.channel = channel;
            }

            public string GetSupportedProtocols()
            {
                XNamespace description = "http://www.hartcomm.org/Schemas/FDT/Protocol/Description";
                return new XElement(description + "BusCategories", new XElement(description + "ProtDescriptionRef",
                    new XAttribute("id", SimBus1.ProtocolId.ToString("B").ToUpperInvariant()), new XAttribute("name", SimBus1.ProtocolName))).ToString();
            }

            public string GetChannelPath() => channel.GetChannelPath();

            public string GetChannelParameters(string parameterPath, string protocolId) => channel.GetChannelParameters(parameterPath, protocolId);

            public bool SetChannelParameters(string parameterPath, string protocolId, string xmlDocument) => channel.SetChannelParameters(parameterPath, protocolId, xmlDocument);

            public bool ConnectRequest(IFdtCommunicationEvents callBack, string invokeId, string protocolId, string fieldbusFrame) => channel.ConnectRequest(callBack, invokeId, protocolId, fieldbusFrame);

            public bool TransactionRequest(string invokeId, string fieldbusFrame) => channel.TransactionRequest(invokeId, fieldbusFrame);

            public bool DisconnectRequest(string invokeId, string fieldbusFrame) => channel.DisconnectRequest(invokeId, fieldbusFrame);

            public void Abort(string fieldbusFrame) => channel.Abort(fieldbusFrame);

            public bool SequenceBegin(string fieldbusFrame) => channel.SequenceBegin(fieldbusFrame);

            public bool SequenceEnd(string fieldbusFrame) => channel.SequenceEnd(fieldbusFrame);

            public bool SequenceStart(string fieldbusFrame) => channel.SequenceStart(fieldbusFrame);
        }
    }
}
