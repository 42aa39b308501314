using System;
using System.IO;
using System.Linq;
using System.Threading;
using Fdt.Dtm;
using MelmeNix.Runtime;
using SimDtmFdt3;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt3.Tests
{
    /// <summary>
    /// The jobs on an FDT 3 DTM in a project, through the runtime: create it, go online/offline, upload/download,
    /// open its web user interface. Each test makes its own project with the stand-in communication DTM (root of the
    /// topology) and a stand-in device DTM on its channel.
    /// </summary>
    [Collection(Fdt3RuntimeCollection.Name)]
    public class ProjectTests
    {
        private static readonly TimeSpan Timeout = TimeSpan.FromSeconds(30);
        private readonly Fdt3RuntimeFixture fixture;

        public ProjectTests(Fdt3RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        /// <summary>A DTM of the catalog's FDT 3 device type is added to a project and its topology and starts.</summary>
        [Fact]
        public void CreatesTheFdt3DtmInAProject()
        {
            using (var dtm = ProjectDtm.Create(fixture, "create"))
            {
                Assert.Equal(3, dtm.Proxy.FdtVersion.Major);
                Assert.Equal(SimDtmFdt3Ids.DeviceTypeId, dtm.Proxy.DTMDeviceTypeInfo.ID);
                Assert.Contains(dtm.Project.Topology.RootNodes, n => n.NodeID == dtm.GatewayItem.DTMID);
                Assert.Contains(dtm.Project.Topology.AllNodes[dtm.GatewayItem.DTMID].ChildNodes, n => n.NodeID == dtm.Item.DTMID);

                // the DTM runs with the default parameters in its store (the project's data set)
                SimDtm simDtm = dtm.SimDtm;
                Assert.Equal("PT-0001", simDtm.ParameterStore.Get("Tag"));
                Assert.Equal(fixture.DtmFolder, simDtm.DtmRootPath);
            }
        }

        /// <summary>The DTM goes online (connected to its simulated device) and offline again.</summary>
        [Fact]
        public void GoesOnlineAndOffline()
        {
            using (var dtm = ProjectDtm.Create(fixture, "online"))
            {
                dtm.GoOnline();
                Assert.True(dtm.Proxy.IsOnline, "not online: " + dtm.Proxy.DTMState + " " + fixture.Environment.Errors());
                Assert.NotNull(dtm.SimDtm.ConnectedDevice);
                Assert.True(dtm.SimDtm.ConnectedThroughParentChannel, "not connected through the communication DTM's channel");

                dtm.GoOffline();
                Assert.False(dtm.Proxy.IsOnline);
                Assert.Null(dtm.SimDtm.ConnectedDevice);
            }
        }

        /// <summary>Upload reads the simulated device's parameters into the DTM's store; download writes the store to it.</summary>
        [Fact]
        public void UploadsAndDownloadsParameters()
        {
            using (var dtm = ProjectDtm.Create(fixture, "transfer"))
            {
                dtm.GoOnline();
                SimDevice device = dtm.SimDtm.ConnectedDevice;
                device["Tag"] = "PT-UPLOADED";

                Assert.True(dtm.Transfer(upload: true), "upload failed " + fixture.Environment.Errors());
                Assert.Equal("PT-UPLOADED", dtm.SimDtm.ParameterStore.Get("Tag"));

                dtm.SimDtm.ParameterStore.Set("RangeHigh", "42");
                Assert.True(dtm.Transfer(upload: false), "download failed " + fixture.Environment.Errors());
                Assert.Equal("42", device["RangeHigh"]);

                dtm.GoOffline();
            }
        }

        /// <summary>
        /// Opening the DTM's UI function hands its web UI (package from the DTM's GUI folder, start page) to a window
        /// of the caller, and the web UI's init is reported back.
        /// </summary>
        [Fact]
        public void OpensTheWebUserInterface()
        {
            using (var dtm = ProjectDtm.Create(fixture, "webui"))
            using (var initialized = new ManualResetEvent(false))
            {
                DtmUiFunctionInitializedEventArgs initArgs = null;
                dtm.Proxy.Events.DtmUiFunctionInitialized += (sender, args) =>
                {
                    initArgs = args;
                    initialized.Set();
                };

                Assert.True(dtm.Proxy.OpenGUI(false));
                Assert.True(initialized.WaitOne(Timeout), "web UI not initialized " + fixture.Environment.Errors());

                TestWebUiWindow window = fixture.Environment.Gui.Windows.Last(w => w.DtmId == dtm.Item.DTMID);
                Assert.Equal(Path.Combine(fixture.DtmFolder, "GUI", SimDtmFdt3Ids.WebUiPackageFile), window.WebUiPackagePath);
                Assert.Equal(SimDtmFdt3Ids.WebUiStartPage, window.StartPage);
                Assert.Equal(SimDtmFdt3Ids.ParameterUiFunctionId, window.InitArguments.FunctionId);
                Assert.True(initArgs.IsSucceeded);
                Assert.Contains(initArgs.InvokeId, dtm.SimDtm.OpenUserInterfaces);

                dtm.Proxy.CloseAllGUIs();
            }
        }

        /// <summary>
        /// Closing a project releases a running DTM that is only in its DTM list (not in the topology) without an error:
        /// only DTMs that communicate are taken offline through the topology first.
        /// </summary>
        [Fact]
        public void ClosesAProjectWithADtmOnlyInTheDtmList()
        {
            IFrameProject project = fixture.Frame.CreateProject("list only " + Guid.NewGuid().ToString("N"), fixture.Environment, fixture.Environment);
            IDTMListItem item = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.SimGatewayType));
            item.OpenDTM().Dispose();
            Assert.True(((IFdt3DtmListItem)item).WaitForRunningState(), "DTM not running: " + item.DTMState + " " + fixture.Environment.Errors());
            int logged = fixture.Environment.Log.Count();

            project.DisposeRequest(true);

            Assert.DoesNotContain(SimDtm.Instances, d => d.DtmSystemTag == item.SystemTag);
            Assert.DoesNotContain(fixture.Environment.Log.Skip(logged), e => e.Type == LogEventTypeEnum.Error);
        }

        /// <summary>A project with one stand-in DTM at the root of its topology, its proxy and the DTM object the runtime runs.</summary>
        private sealed class ProjectDtm : IDisposable
        {
            private readonly Fdt3RuntimeFixture fixture;

            private ProjectDtm(Fdt3RuntimeFixture fixture, IFrameProject project, IDTMListItem gatewayItem, IDTMProxy gatewayProxy, IDTMListItem item, IDTMProxy proxy)
            {
                this.fixture = fixture;
                Project = project;
                GatewayItem = gatewayItem;
                GatewayProxy = gatewayProxy;
                Item = item;
                Proxy = proxy;
            }

            public IFrameProject Project { get; }

            /// <summary>The communication DTM (root).</summary>
            public IDTMListItem GatewayItem { get; }

            public IDTMProxy GatewayProxy { get; }

            /// <summary>The device DTM (on the communication DTM's channel).</summary>

            public IDTMListItem Item { get; }

            public IDTMProxy Proxy { get; }

            public SimDtm SimDtm => SimDtm.Instances.Single(d => d.DtmSystemTag == Item.SystemTag);

            public static ProjectDtm Create(Fdt3RuntimeFixture fixture, string name)
            {
                IDeviceTypeInfoEntry gatewayType = fixture.SimGatewayType;
                IDeviceTypeInfoEntry deviceType = fixture.SimDeviceType;
                Assert.NotNull(gatewayType);
                Assert.NotNull(deviceType);

                IFrameProject project = fixture.Frame.CreateProject(name + " " + Guid.NewGuid().ToString("N"), fixture.Environment, fixture.Environment);

                // the communication DTM at the root
                IDTMListItem gatewayItem = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(gatewayType));
                Assert.True(project.Topology.ValidateAddDTM(gatewayItem.DTMID, null, null), "the communication DTM may not be a root: " + fixture.Environment.Errors());
                project.Topology.AddDTM(gatewayItem.DTMID, null, null, true);
                IDTMProxy gatewayProxy = gatewayItem.OpenDTM();
                Assert.True(((IFdt3DtmListItem)gatewayItem).WaitForRunningState(), "communication DTM not running: " + gatewayItem.DTMState + " " + fixture.Environment.Errors());

                // the device on its channel
                IDTMListItem item = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(deviceType));
                Assert.True(
                    project.Topology.ValidateAddDTM(item.DTMID, gatewayItem.DTMID, SimDtmFdt3Ids.SimBusChannelId),
                    "the device may not be added to the communication DTM's channel: " + fixture.Environment.Errors());
                project.Topology.AddDTM(item.DTMID, gatewayItem.DTMID, SimDtmFdt3Ids.SimBusChannelId, true);

                IDTMProxy proxy = item.OpenDTM();
                Assert.True(((IFdt3DtmListItem)item).WaitForRunningState(), "DTM not running: " + item.DTMState + " " + fixture.Environment.Errors());
                return new ProjectDtm(fixture, project, gatewayItem, gatewayProxy, item, proxy);
            }

            public void GoOnline()
            {
                Proxy.GoOnline(ConnectMode.Online);
                WaitFor(() => Proxy.IsOnline, "online");
            }

            public void GoOffline()
            {
                Proxy.GoOffline(true);
                WaitFor(() => !Proxy.IsOnline, "offline");
            }

            /// <summary>Upload or download; true when the runtime reports it done and successful.</summary>
            public bool Transfer(bool upload)
            {
                using (var finished = new ManualResetEvent(false))
                {
                    bool success = false;
                    DTMUploadFinishedEventHandler uploaded = (sender, dtmId, ok) =>
                    {
                        success = ok;
                        finished.Set();
                    };
                    DTMDownloadFinishedEventHandler downloaded = (sender, dtmId, ok) =>
                    {
                        success = ok;
                        finished.Set();
                    };
                    Proxy.Events.DTMUploadFinished += uploaded;
                    Proxy.Events.DTMDownloadFinished += downloaded;
                    try
                    {
                        if (upload)
                        {
                            Proxy.UploadParameters();
                        }
                        else
                        {
                            Proxy.DownloadParameters();
                        }

                        Assert.True(finished.WaitOne(Timeout), (upload ? "upload" : "download") + " did not finish " + fixture.Environment.Errors());
                        return success;
                    }
                    finally
                    {
                        Proxy.Events.DTMUploadFinished -= uploaded;
                        Proxy.Events.DTMDownloadFinished -= downloaded;
                    }
                }
            }

            public void Dispose()
            {
                try
                {
                    Proxy.Dispose();
                    GatewayProxy.Dispose();
                }
                finally
                {
                    Project.DisposeRequest(true);
                }
            }

            private void WaitFor(Func<bool> condition, string what)
            {
                DateTime end = DateTime.UtcNow + Timeout;
                while (!condition())
                {
                    Assert.True(DateTime.UtcNow < end, "not " + what + ": " + Proxy.DTMState + " " + fixture.Environment.Errors());
                    Thread.Sleep(50);
                }
            }
        }
    }
}
