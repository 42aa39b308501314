/*
 * Runs device jobs against FDT 1.2 device types: each test adds the bus master type as a root node
 * and the temperature transmitter type below it, then connects, reads, writes, renames, saves or
 * diagnoses, and checks the result. Jobs are started and finished through Begin/End pairs on the
 * project, node, diagnosis and control interfaces. Each job gets a new id from clsGuid.GetGuid.
 * Parameters are set and read through the device's parameter window. That window is opened with
 * the shared OpenWindow helper of PWDOFDTJobTests, and its grid is then found by a recursive
 * search.
 */
using System.Linq;
using System.Windows.Forms;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using PWUtil5;
using Xunit;

namespace PWDO_FDT.Tests
{
    /// <summary>
    /// The device jobs on FDT 1.2 DTMs (the stand-ins SimDtmFdt1), whose runtime exports an online DTM only with
    /// ExportEvenOnline.
    /// </summary>
    public class PWDOFDTFdt1Tests : System.IDisposable
    {
        /// <summary>
        /// xUnit creates a new instance of the class for each test, so every test runs on its own
        /// fixture and project, and Dispose releases that fixture when the test ends.
        /// </summary>
        private readonly clsAddinFixture f = new clsAddinFixture("1");

        public void Dispose() { f.Dispose(); }

        /// <summary>
        /// Finds a catalogue entry by its display name; Single throws if no entry, or more than one
        /// entry, has that name.
        /// </summary>
        private IQuaneVelCatalogueNode Type(string name)
        {
            return f.Kernel.Catalogue.Collection.Single(n => n.Name == name);
        }

        [Fact]
        public void Read_KeepsTheDataOfTheConnectedDevice()
        {
            IQuaneVelProject project = f.Kernel.Project;
            // The bus gets a null parent and so becomes a root node; the transmitter is then added
            // below it.
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");
            IQuaneVelProjectNode tt = f.AddDevice(bus, Type("Simulated temperature transmitter (FDT 1.2)"), "TT-101");

            // The third argument is the flag that the Connect helper of PWDOFDTJobTests passes as
            // children, so this call connects the bus together with the transmitter below it.
            Assert.True(project.EndConnectNode(project.BeginConnectNode(clsGuid.GetGuid(false), bus.Id, true, true, null, null)));
            // Reads the transmitter after the connect; the node's data must then contain the text
            // DtmDeviceType.
            Assert.True(project.EndUploadNode(project.BeginUploadNode(clsGuid.GetGuid(false), tt.Id, false, true, null, null)));
            Assert.Contains("DtmDeviceType", f.Data(tt));
        }

        /// <summary>
        /// A parameter in the device's parameter window (the DTM's ActiveX control with its grid of parameters), set
        /// there when a value is given; the value the window shows.
        /// </summary>
        private static string Parameter(IQuaneVelProjectNode node, string id, string value)
        {
            // The device menu must have exactly one entry, the parameter window; Single fails the
            // call otherwise.
            QuaneVelMenuItem parameter = node.EndGetMenu(node.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE, null, null)).Single();
            Control control = PWDOFDTJobTests.OpenWindow(node, parameter.UiTyp, parameter.UiTypInfo);
            // Rows are matched on the text of the first cell (the parameter id), and the value
            // sits in the second cell; a missing or repeated id makes Single throw.
            DataGridViewCell cell = Grid(control).Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells[0].Value == id).Cells[1];
            // A null value means read only: the cell is left as the window filled it.
            if (value != null) cell.Value = value;
            // The shown text is taken before the control is unloaded and disposed.
            string shown = (string)cell.Value;
            IQuaneVelControl pwcontrol = (IQuaneVelControl)control;
            // The control is unloaded through its own interface, and must report success, before
            // the Windows Forms control is disposed.
            Assert.True(pwcontrol.EndUnload(pwcontrol.BeginUnload(null, null)));
            control.Dispose();
            return shown;
        }

        private static DataGridView Grid(Control control)
        {
            // Depth-first search that returns the control itself if it is a grid, else the first
            // grid found among its children in order, else null; so it finds a grid nested at any
            // depth, whereas SetParameter of PWDOFDTJobTests looks only at direct children.
            return control as DataGridView ?? control.Controls.Cast<Control>().Select(Grid).FirstOrDefault(g => g != null);
        }

        [Fact]
        public void ParameterWindow_AChangedValueIsWrittenToTheDeviceAndReadBack()
        {
            IQuaneVelProject project = f.Kernel.Project;
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");
            IQuaneVelProjectNode tt = f.AddDevice(bus, Type("Simulated temperature transmitter (FDT 1.2)"), "TT-101");
            Assert.True(project.EndConnectNode(project.BeginConnectNode(clsGuid.GetGuid(false), bus.Id, true, true, null, null)));

            // Writes 120 and downloads it. The window is then set to 90 without a download, and
            // the device is read, so the final read-only call must show 120 rather than 90.
            Parameter(tt, "UpperRange", "120");
            Assert.True(project.EndDownloadNode(project.BeginDownloadNode(clsGuid.GetGuid(false), tt.Id, false, true, null, null)));
            Parameter(tt, "UpperRange", "90");
            Assert.True(project.EndUploadNode(project.BeginUploadNode(clsGuid.GetGuid(false), tt.Id, false, true, null, null)));

            Assert.Equal("120", Parameter(tt, "UpperRange", null));
        }

        [Fact]
        public void SetTagname_ReachesTheDtm_AndAnEmptyOneIsRefused()
        {
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");
            IQuaneVelProjectNode tt = f.AddDevice(bus, Type("Simulated temperature transmitter (FDT 1.2)"), "TT-101");

            // An empty tag name; the End call returns nothing to check, so the refusal is seen
            // through the UpdateTagNameFailed message and through the tag, which stays TT-101.
            tt.EndSetTagname(tt.BeginSetTagname(clsGuid.GetGuid(false), "", null, null));

            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("UpdateTagNameFailed"));
            Assert.Equal("TT-101", tt.Tagname);
            // After a save, the node's data must still carry the former tag as the
            // DtmSystemGuiLabel element's value.
            Assert.True(f.Save(f.File("plant.PW6")));
            Assert.Contains(">TT-101</DtmSystemGuiLabel>", f.Data(tt));
        }

        [Fact]
        public void SaveCloseOpen_GivesTheReadDeviceAndItsDataBack()
        {
            IQuaneVelProject project = f.Kernel.Project;
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");
            IQuaneVelProjectNode tt = f.AddDevice(bus, Type("Simulated temperature transmitter (FDT 1.2)"), "TT-101");
            Assert.True(project.EndConnectNode(project.BeginConnectNode(clsGuid.GetGuid(false), bus.Id, true, true, null, null)));
            Assert.True(project.EndUploadNode(project.BeginUploadNode(clsGuid.GetGuid(false), tt.Id, false, true, null, null)));
            // Takes the dtmPersistStream element up to its value attribute of upper-case hex
            // digits; with no match Value is empty, which the NotEmpty check below catches.
            string data = System.Text.RegularExpressions.Regex.Match(f.Data(tt), "dtmPersistStream[^>]*value=\"[0-9A-F]+\"").Value;
            string file = f.File("plant.PW6");

            Assert.True(f.Save(file));
            // New and then Open, so the nodes checked below are rebuilt from the saved file alone.
            Assert.True(f.New());
            Assert.True(f.Open(file));

            // The only node without parents is the bus, and its only child is the transmitter.
            IQuaneVelProjectNode root = f.Kernel.Project.Collection.Single(n => n.Parents.Count == 0);
            IQuaneVelProjectNode child = root.Children.Single();
            Assert.True(root.Loaded);
            Assert.True(child.Loaded);
            Assert.Equal("TT-101", child.Tagname);
            Assert.NotEmpty(data);
            // The persist stream text taken before the save must reappear in the reopened node's
            // data.
            Assert.Contains(data, f.Data(child));
        }

        [Fact]
        public void DiagnosisUpdate_ReadsTheStateOfTheConnectedDevice()
        {
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");
            IQuaneVelProjectNode tt = f.AddDevice(bus, Type("Simulated temperature transmitter (FDT 1.2)"), "TT-101");
            IQuaneVelDiagnosis diagnosis = f.Kernel.Diagnosis;
            Assert.True(f.Kernel.Project.EndConnectNode(f.Kernel.Project.BeginConnectNode(clsGuid.GetGuid(false), bus.Id, true, true, null, null)));

            Assert.True(diagnosis.EndDiagnosisUpdate(diagnosis.BeginDiagnosisUpdate(clsGuid.GetGuid(false), f.Kernel.Project.Collection, false, 0, null, null)));

            // The node is cast to its diagnosis interface; once the bus is connected, the
            // transmitter's state must be DIAGNOSIS_ACTIVE.
            Assert.Equal(QuaneVelEnumProjectNodeDiagnosisState.DIAGNOSIS_ACTIVE, ((IQuaneVelProjectNodeDiagnosis)tt).State);
        }

        [Fact]
        public void FunctionMenu_OfTheBusMasterWithoutFunctions_IsEmpty()
        {
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");

            // The bus's menu of additional functions must be empty, and the error handler must
            // have collected nothing, so an empty function list is not reported as an error.
            Assert.Empty(bus.EndGetMenu(bus.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_ADDITIONAL, null, null)));
            Assert.Empty(f.Kernel.ErrorHandler.Collection);
        }
    }
}
