using System;
using System.IO;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Reporting;
using MelmeNix.Runtime;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt2.Tests
{
    /// <summary>
    /// The jobs on an FDT 2 DTM in a project, through the runtime: create it, go online/offline, upload/download, run
    /// a function, get a report, open its user interface, save it with the project and load it back. Each test makes
    /// its own project with the stand-in communication DTM (root of the topology) and a stand-in device DTM on its
    /// channel (see <see cref="ProjectDtm"/>).
    /// </summary>
    [Collection(Fdt2RuntimeCollection.Name)]
    public class ProjectTests
    {
        private readonly Fdt2RuntimeFixture fixture;

        public ProjectTests(Fdt2RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        /// <summary>A DTM of the catalog's FDT 2 device type is added to a project and its topology and starts.</summary>
        [Fact]
        public void CreatesTheFdt2DtmInAProject()
        {
            using (var dtm = ProjectDtm.Create(fixture, "create"))
            {
                Assert.Equal(2, dtm.Proxy.FdtVersion.Major);
                Assert.Equal(SimDtmInfoBuilder.DeviceTypeId, dtm.Proxy.DTMDeviceTypeInfo.ID);
                Assert.Contains(dtm.Project.Topology.RootNodes, n => n.NodeID == dtm.BusItem.DTMID);
                Assert.Contains(dtm.Project.Topology.AllNodes[dtm.BusItem.DTMID].ChildNodes, n => n.NodeID == dtm.Item.DTMID);

                // the DTM runs from its root folder with the factory parameters in its data set, its device on the bus
                // at its address
                SimDtm simDtm = dtm.SimDtm;
                Assert.Equal(fixture.DtmFolder, simDtm.DtmRootPath);
                Assert.Equal("SIM-PT-100", simDtm.Data.Get("Tag"));
                Assert.Same(simDtm.Device, SimBus.Find(simDtm.Data.Address));
                Assert.Contains(dtm.Item.SystemTag, dtm.SimBusDtm.Channel.Children);
            }
        }

        /// <summary>The DTM goes online (connected to its device through the communication DTM's channel) and offline again.</summary>
        [Fact]
        public void GoesOnlineAndOffline()
        {
            using (var dtm = ProjectDtm.Create(fixture, "online"))
            {
                dtm.GoOnline();
                Assert.True(dtm.BusProxy.IsOnline, "the communication DTM did not go online with its child");
                Assert.NotNull(dtm.SimDtm.CommunicationReference);
                Assert.Equal(1, dtm.SimBusDtm.Channel.ConnectionCount);

                dtm.GoOffline();
                Assert.Null(dtm.SimDtm.CommunicationReference);
                Assert.Equal(0, dtm.SimBusDtm.Channel.ConnectionCount);
            }
        }

        /// <summary>Upload reads the device's parameters into the DTM's data; download writes the DTM's data to the device.</summary>
        [Fact]
        public void UploadsAndDownloadsParameters()
        {
            using (var dtm = ProjectDtm.Create(fixture, "transfer"))
            {
                dtm.GoOnline();
                SimDevice device = dtm.SimDtm.Device;
                device.Write("Tag", "PT-UPLOADED");

                Assert.True(dtm.Transfer(upload: true), "upload failed " + fixture.Environment.Errors());
                Assert.Equal("PT-UPLOADED", dtm.SimDtm.Data.Get("Tag"));

                dtm.SimDtm.Data.Set("UpperRange", "42");
                Assert.True(dtm.Transfer(upload: false), "download failed " + fixture.Environment.Errors());
                Assert.Equal("42", device.Read("UpperRange"));

                dtm.GoOffline();
            }
        }

        /// <summary>The DTM's functions are listed; its command function runs and changes the DTM's data.</summary>
        [Fact]
        public void RunsTheCommandFunction()
        {
            using (var dtm = ProjectDtm.Create(fixture, "function"))
            {
                CommandFunction command = dtm.Proxy.DTMFunctions.FunctionItems.OfType<CommandFunction>().Single();
                Assert.Equal(SimFunctions.LoadFactoryValuesFunctionId, command.FunctionId);
                dtm.SimDtm.Data.Set("Unit", "psi");

                dtm.Proxy.ExecuteCommandFunction(command, new FdtList<FunctionArgument>());

                dtm.WaitFor(() => dtm.SimDtm.Data.Get("Unit") == "bar", "the factory values loaded");
            }
        }

        /// <summary>The DTM's report list is read and the report is written into the given folder.</summary>
        [Fact]
        public void GetsTheReport()
        {
            using (var dtm = ProjectDtm.Create(fixture, "report"))
            {
                ExecutableReport report = dtm.Proxy.AvailableReports.AvailableReports.OfType<ExecutableReport>().Single();
                string folder = Path.Combine(fixture.RootFolder, "reports");

                string file = dtm.Proxy.GetReport(report.ReportId, new Uri(folder + Path.DirectorySeparatorChar));

                Assert.Equal(folder, Path.GetDirectoryName(file));
                Assert.Contains("Tag=SIM-PT-100", File.ReadAllLines(file));
            }
        }

        /// <summary>The DTM's data is saved with the project; the project opened again gives the DTM its data back.</summary>
        [Fact]
        public void SavesWithTheProjectAndLoadsBack()
        {
            string name;
            string dtmId;
            using (var dtm = ProjectDtm.Create(fixture, "save"))
            {
                dtm.SimDtm.Data.Set("Tag", "PT-SAVED");
                dtm.Project.SaveProject(true);
                name = dtm.Name;
                dtmId = dtm.Item.DTMID;
            }

            IFrameProject reopened = fixture.Frame.OpenProject(name, fixture.Environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, fixture.Environment);
            Assert.NotNull(reopened);
            try
            {
                IDTMListItem item = reopened.DTMs.Single(i => i.DTMID == dtmId);
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    Assert.True(((IFdt2DTMListItem)item).WaitForRunningState(), "DTM not running: " + item.DTMState + " " + fixture.Environment.Errors());
                    Assert.Equal("PT-SAVED", SimDtm.Instances.Single(d => d.DtmSystemTag == item.SystemTag).Data.Get("Tag"));
                }
            }
            finally
            {
                reopened.DisposeRequest(true);
            }
        }

        /// <summary>Opening the DTM's user interface hands its Windows Forms control to a window of the caller.</summary>
        [Fact]
        public void OpensTheUserInterface()
        {
            using (var dtm = ProjectDtm.Create(fixture, "ui"))
            {
                Assert.True(dtm.Proxy.OpenGUI(false), "the user interface did not open " + fixture.Environment.Errors());
                dtm.WaitFor(() => fixture.Environment.Gui.Windows.Any(w => w.DtmId == dtm.Item.DTMID && w.Control != null), "the control in a window");

                TestWindow window = fixture.Environment.Gui.Windows.Last(w => w.DtmId == dtm.Item.DTMID);
                Assert.IsType<System.Windows.Forms.DataGridView>(window.Control);
                dtm.Proxy.CloseAllGUIs();
            }
        }
    }
}
