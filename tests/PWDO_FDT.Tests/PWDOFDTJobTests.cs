/*
 * Runs the frame's device jobs end to end: a communication type as a root node, with a device type
 * below it. Every job is started with a Begin call and finished with its End call, taking a new id
 * each time. Tests check node state, the UI kernel's messages, the error handler and the node's
 * persistent data. The window helpers load the control class that the node's user-interface info
 * names, initialise it with the node, and unload it before disposing it; the Fdt1 and Fdt3 tests
 * reuse OpenWindow. Parameters decodes the data subset that holds the device's values, so written
 * and read values can be compared.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using PWUtil5;
using Xunit;

namespace PWDO_FDT.Tests
{
    /// <summary>
    /// The device jobs of the frame's menus, through the kernel, the add-in and the FDT runtime
    /// with the stand-in FDT 2 DTMs (a bus master and a pressure transmitter on its bus).
    /// </summary>
    public class PWDOFDTJobTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new class instance per test, so every test gets its own fixture and
        /// project, released in Dispose.
        /// </summary>
        private readonly clsAddinFixture f = new clsAddinFixture();

        public void Dispose() { f.Dispose(); }

        private IQuaneVelProject Project { get { return f.Kernel.Project; } }

        /// <summary>
        /// Every job call takes a new id from this helper.
        /// </summary>
        private static string Guid() { return clsGuid.GetGuid(false); }

        /// <summary>
        /// The window of a node as the frame opens it (modUseCase.GetUserInterfaceProgId, then the
        /// control initialised with the node).
        /// </summary>
        internal static Control OpenWindow(IQuaneVelProjectNode node, QuaneVelEnumUserinterfaceType typ, string typinfo)
        {
            Control control;
            // Fails the test if initialisation returns false, so callers always get a control that
            // has something to show.
            Assert.True(InitWindow(node, typ, typinfo, out control));
            return control;
        }

        /// <summary>
        /// False when the control has nothing to show (a function of the DTM without user interface).
        /// </summary>
        private static bool InitWindow(IQuaneVelProjectNode node, QuaneVelEnumUserinterfaceType typ, string typinfo, out Control control)
        {
            // The node is cast to its control-information interface, which gives the assembly and
            // class of the window for the given UI type.
            IQuaneVelControlInformation ctrlinfo = (IQuaneVelControlInformation)node;
            QuaneVelUserInterfaceInformation info = ctrlinfo.EndGetUserInterfaceInfo(ctrlinfo.BeginGetUserInterfaceInfo(typ, typinfo, null, null));
            // AssemblyClassname holds an assembly path and a class name separated by '|'; for
            // example, "A.dll|N.C" gives progid[0] = "A.dll" and progid[1] = "N.C". Without a '|',
            // progid[1] throws IndexOutOfRangeException.
            string[] progid = info.AssemblyClassname.Split('|');
            // LoadFrom loads the assembly from that path, and CreateInstance calls the class's
            // parameterless constructor; if the class is not found, the result is null and the
            // initialise call below throws.
            control = (Control)System.Reflection.Assembly.LoadFrom(progid[0]).CreateInstance(progid[1]);
            IQuaneVelControl pwcontrol = (IQuaneVelControl)control;
            // The control is handed out through the out parameter even when this returns false, so
            // the caller must still dispose it, as AdditionalFunction_RunsTheFunctionOfTheDtm
            // does.
            return pwcontrol.EndInitialise(pwcontrol.BeginInitialise(null, node, typ, typinfo, null, null));
        }

        private static void CloseWindow(Control control)
        {
            IQuaneVelControl pwcontrol = (IQuaneVelControl)control;
            // The unload must report success before the Windows Forms control is disposed.
            Assert.True(pwcontrol.EndUnload(pwcontrol.BeginUnload(null, null)));
            control.Dispose();
        }

        /// <summary>
        /// Changes a parameter in the device's parameter window (the DTM's grid of parameters).
        /// </summary>
        private static void SetParameter(IQuaneVelProjectNode node, string id, string value)
        {
            QuaneVelMenuItem parameter = node.EndGetMenu(node.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE, null, null)).Single();
            Control control = OpenWindow(node, parameter.UiTyp, parameter.UiTypInfo);
            // Only the window's direct children are searched, and there must be exactly one grid
            // among them.
            DataGridView grid = control.Controls.OfType<DataGridView>().Single();
            // The row whose first cell holds the id gets the new value in its second cell; closing
            // the window afterwards runs the control's unload.
            grid.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells[0].Value == id).Cells[1].Value = value;
            CloseWindow(control);
        }

        /// <summary>
        /// The parameters of the device in its node's persistent data (the stand-in DTM keeps
        /// them in the data subset "Parameters", lines "id=value").
        /// </summary>
        private Dictionary<string, string> Parameters(IQuaneVelProjectNode node)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(f.Data(node));
            // local-name() matches elements whatever their namespace: this selects the Data child
            // of the data subset whose Key is Parameters. If there is no such subset, subset is
            // null and InnerText throws.
            XmlNode subset = doc.SelectSingleNode("//*[local-name()='ImportExportDataSubset'][*[local-name()='Key']='Parameters']/*[local-name()='Data']");
            // The Data text is Base64 of UTF-8 lines, split on '\n' and cut at the first '=', so
            // "Unit=psi" gives key Unit and value psi. A line without '=', such as an empty last
            // line, makes Substring throw, and a repeated key makes ToDictionary throw.
            return Encoding.UTF8.GetString(Convert.FromBase64String(subset.InnerText)).Split('\n')
                           .ToDictionary(l => l.Substring(0, l.IndexOf('=')), l => l.Substring(l.IndexOf('=') + 1));
        }

        private bool Connect(IQuaneVelProjectNode node, bool children)
        {
            // children selects whether the nodes below this one are connected too.
            return Project.EndConnectNode(Project.BeginConnectNode(Guid(), node.Id, children, true, null, null));
        }

        private bool Upload(IQuaneVelProjectNode node)
        {
            // Reads a single node; the third argument is false here, whereas the project-wide read
            // passes true with an empty node id.
            return Project.EndUploadNode(Project.BeginUploadNode(Guid(), node.Id, false, true, null, null));
        }

        [Fact]
        public void ScanDeviceCatalogue_ListsTheDeviceTypesOfTheDtmCatalog()
        {
            IQuaneVelCatalogueNode device = f.DeviceType;

            // The device type's DeviceObject must be the add-in object itself.
            Assert.Same(f.Addin, device.DeviceObject);
            Assert.Equal("Simulated pressure transmitter", device.Name);
            Assert.Equal("Simulation", device.Vendor);
            Assert.NotEqual("", device.DeviceTypeVersion);
            // At least one protocol that the device requires must be among those the communication
            // type supports.
            Assert.Contains(device.RequiredProtocols, p => f.CommunicationType.SupportedProtocols.Any(s => s.Id == p.Id));
            Assert.True(device.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_CONNECT));
        }

        [Fact]
        public void AddDevice_GoesWhereTheTopologyAllowsIt()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");

            Assert.True(modem.Loaded);
            Assert.Same(modem, pt101.Parents.Single());
            Assert.Contains("DtmNode", f.Data(pt101));
            // A device type offered as a root gets no node: AddDevice returns null, and the
            // project keeps its two nodes.
            Assert.Null(f.AddDevice(null, f.DeviceType, "PT-102"));
            Assert.Equal(2, Project.Collection.Count);
        }

        [Fact]
        public void ConnectReadDisconnect_GoOnlineWithTheDevice()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");

            Assert.True(Connect(modem, true));
            Assert.Equal(QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE, pt101.OnlineState);
            Assert.True(Upload(pt101));
            // The disconnect is given an empty node id; afterwards the bus must have no
            // connection.
            Assert.True(Project.EndDisconnectNode(Project.BeginDisconnectNode(Guid(), "", true, null, null)));
            Assert.Equal(QuaneVelEnumNodeOnlineState.ID_OSTATE_NOCONNECTION, modem.OnlineState);
        }

        [Fact]
        public void ParameterChangedInTheWindow_IsWrittenAndReadBack()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");
            Assert.True(Connect(modem, true));

            // Writes 16 and downloads it, then sets 20 in the window and reads the device. The
            // read must bring back 16 over the 20.
            SetParameter(pt101, "UpperRange", "16");
            Assert.True(Project.EndDownloadNode(Project.BeginDownloadNode(Guid(), pt101.Id, false, true, null, null)));
            SetParameter(pt101, "UpperRange", "20");
            Assert.True(Upload(pt101));

            Assert.Equal("16", Parameters(pt101)["UpperRange"]);
        }

        [Fact]
        public void ParameterChangedInTheWindow_ChangesTheSavedProject()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");
            // The project is saved before the edit, so the Changed check below follows a change
            // made after the save.
            Assert.True(f.Save(f.File("plant.PW6")));

            SetParameter(pt101, "UpperRange", "33");

            Assert.True(Project.Changed);
        }

        [Fact]
        public void DiagnosisUpdate_ReadsTheStateOfTheConnectedDevice()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");
            IQuaneVelDiagnosis diagnosis = f.Kernel.Diagnosis;

            // Before the connect, the device's diagnosis state must be NOT_SUPPORTED; after the
            // connect and a second update, it must be some other state.
            Assert.True(diagnosis.EndDiagnosisUpdate(diagnosis.BeginDiagnosisUpdate(Guid(), Project.Collection, false, 0, null, null)));
            Assert.Equal(QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED, ((IQuaneVelProjectNodeDiagnosis)pt101).State);
            Assert.True(Connect(modem, true));
            Assert.True(diagnosis.EndDiagnosisUpdate(diagnosis.BeginDiagnosisUpdate(Guid(), Project.Collection, false, 0, null, null)));

            Assert.NotEqual(QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED, ((IQuaneVelProjectNodeDiagnosis)pt101).State);
        }

        [Fact]
        public void SaveCloseOpen_GivesTheDevicesAndTheirDataBack()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");
            // Unit is set to psi before the save, and must come back from the reopened file in the
            // child's data.
            SetParameter(pt101, "Unit", "psi");
            string file = f.File("plant.PW6");

            Assert.True(f.Save(file));
            Assert.True(f.New());
            Assert.True(f.Open(file));

            IQuaneVelProjectNode root = Project.Collection.Single(n => n.Parents.Count == 0);
            IQuaneVelProjectNode child = root.Children.Single();
            Assert.True(root.Loaded);
            Assert.True(child.Loaded);
            Assert.Equal("PT-101", child.Tagname);
            Assert.Equal("psi", Parameters(child)["Unit"]);
            // The restored root must also connect together with its children.
            Assert.True(Connect(root, true));
        }

        [Fact]
        public void OpenProject_WhoseDtmIsNotInstalled_GivesTheAddinsMessage()
        {
            f.AddDevice(null, f.CommunicationType, "MODEM1");
            string file = f.File("plant.PW6");
            Assert.True(f.Save(file));
            // The type id, without braces, is replaced everywhere in the saved text by a new GUID,
            // ignoring case, so the file names a DTM type that does not exist. Opening it then
            // leaves the node unloaded with DtmNotInstalled, and a connect fails with
            // NoConnection.
            string typeid = f.CommunicationType.Id.Trim('{', '}');
            File.WriteAllText(file, Regex.Replace(File.ReadAllText(file), typeid, System.Guid.NewGuid().ToString(), RegexOptions.IgnoreCase));

            Assert.True(f.Open(file));

            IQuaneVelProjectNode node = Project.Collection.Single();
            Assert.False(node.Loaded);
            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("DtmNotInstalled"));
            Assert.False(Connect(node, false));
            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("NoConnection"));
        }

        [Fact]
        public void OpenProject_WithANewDeviceOfAnUnknownType_GivesCatalogueEntryNotFound()
        {
            f.AddDevice(null, f.CommunicationType, "MODEM1");
            string file = f.File("plant.PW6");
            Assert.True(f.Save(file));
            XmlDocument doc = new XmlDocument();
            doc.Load(file);
            // The first ProjectNode element gets a new catalogue id in upper-case braced form and
            // loses its PersistentData. The open still returns true, but the node stays unloaded
            // and CatalogueEntryNotFound is shown.
            XmlElement node = (XmlElement)doc.SelectSingleNode("//ProjectNode");
            node.SetAttribute("CatalogueId", System.Guid.NewGuid().ToString("B").ToUpperInvariant());
            node.RemoveChild(node.SelectSingleNode("PersistentData"));
            doc.Save(file);

            Assert.True(f.Open(file));

            Assert.False(Project.Collection.Single().Loaded);
            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("CatalogueEntryNotFound"));
        }

        [Fact]
        public void OpenProject_WithDataThatIsNoDevice_GivesInvalidProjectFile()
        {
            f.AddDevice(null, f.CommunicationType, "MODEM1");
            string file = f.File("plant.PW6");
            Assert.True(f.Save(file));
            XmlDocument doc = new XmlDocument();
            doc.Load(file);
            // Setting InnerText stores "<Other/>" as escaped text, not as a child element. On
            // open, the node stays unloaded and InvalidProjectFile is shown.
            doc.SelectSingleNode("//PersistentData").InnerText = "<Other/>";
            doc.Save(file);

            Assert.True(f.Open(file));

            Assert.False(Project.Collection.Single().Loaded);
            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("InvalidProjectFile"));
        }

        [Fact]
        public void DeleteDevice_RemovesItsDtm()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            f.AddDevice(modem, f.DeviceType, "PT-101");

            // Removing the bus must empty the whole collection, child included; a bus with the
            // same tag can then be added again.
            Assert.True(Project.EndRemoveProjectNode(Project.BeginRemoveProjectNode(Guid(), modem.Id, null, null)));

            Assert.Empty(Project.Collection);
            Assert.NotNull(f.AddDevice(null, f.CommunicationType, "MODEM1"));
        }

        [Fact]
        public void MoveDevice_FollowsTheTopology_AndGoesBackWhereItIsNotAllowed()
        {
            IQuaneVelProjectNode modem1 = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode modem2 = f.AddDevice(null, f.CommunicationType, "MODEM2");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem1, f.DeviceType, "PT-101");

            // A move to the second bus must succeed without any message.
            Assert.True(Project.EndMoveProjectNode(Project.BeginMoveProjectNode(Guid(), pt101.Id, modem2.Id, null, null)));
            Assert.Same(modem2, pt101.Parents.Single());
            Assert.Empty(f.UIKernel.Messages);

            // A move to an empty parent id is not checked for its result: the device must stay
            // under the second bus, and MoveDtmFailed must be shown.
            Project.EndMoveProjectNode(Project.BeginMoveProjectNode(Guid(), pt101.Id, "", null, null));
            Assert.Same(modem2, pt101.Parents.Single());
            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("MoveDtmFailed"));
        }

        [Fact]
        public void ExchangeDevice_GivesTheNodeANewDtmOfTheOtherType()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            string old = f.Data(modem);

            // The exchange keeps the node's id; the node must stay loaded, and its data must
            // differ from the data taken before.
            string id = Project.EndExchangeProjectNode(Project.BeginExchangeProjectNode(Guid(), modem.Id, f.CommunicationType.Id, null, null));

            Assert.Equal(modem.Id, id);
            Assert.True(modem.Loaded);
            Assert.NotEqual(old, f.Data(modem));
        }

        [Fact]
        public void SetTagname_IsTheDtmsTag()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");

            // The new tag must survive a save and open, both as the node's tag and inside its
            // data.
            modem.EndSetTagname(modem.BeginSetTagname(Guid(), "MODEM-A", null, null));
            string file = f.File("plant.PW6");
            f.Save(file);
            f.Open(file);

            Assert.Equal("MODEM-A", Project.Collection.Single().Tagname);
            Assert.Contains("MODEM-A", f.Data(Project.Collection.Single()));
        }

        [Fact]
        public void SetTagname_ThatTheDtmRefuses_LeavesTheFormerTag()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");

            // The DTM refuses an empty tag: UpdateTagNameFailed is shown, and the former tag stays
            // both in memory and through a save and open.
            modem.EndSetTagname(modem.BeginSetTagname(Guid(), "", null, null));

            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("UpdateTagNameFailed"));
            Assert.Equal("MODEM1", modem.Tagname);
            string file = f.File("plant.PW6");
            Assert.True(f.Save(file));
            Assert.True(f.Open(file));
            Assert.Equal("MODEM1", Project.Collection.Single().Tagname);
        }

        [Fact]
        public void ProjectUploadAndDownload_PassOverTheBusMasterWhoseDtmHasNone()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            f.AddDevice(modem, f.DeviceType, "PT-101");
            Assert.True(Connect(modem, true));

            // Projekt > Upload/Download: the whole project, verbose (modUseCase.UploadDevice/DownloadDevice with no node)
            Assert.True(Project.EndUploadNode(Project.BeginUploadNode(Guid(), "", true, true, null, null)));
            // Both project-wide jobs use an empty node id with the third argument true; the bus
            // takes part, and no message may be shown.
            Assert.True(Project.EndDownloadNode(Project.BeginDownloadNode(Guid(), "", true, true, null, null)));

            Assert.Empty(f.UIKernel.Messages);
        }

        [Fact]
        public void DeviceMenus_OfferParameterFunctionsAndReport()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");

            QuaneVelMenuItem parameter = pt101.EndGetMenu(pt101.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE, null, null)).Single();
            QuaneVelMenuItem report = pt101.EndGetMenu(pt101.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT, null, null)).Single();
            // The device offers one parameter entry, one print entry and at least one additional
            // function, each with its own UI type.
            IList<QuaneVelMenuItem> functions = pt101.EndGetMenu(pt101.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_ADDITIONAL, null, null));

            Assert.Equal(QuaneVelEnumUserinterfaceType.PW_FRM_PARAMETER, parameter.UiTyp);
            Assert.NotEmpty(functions);
            Assert.All(functions, m => Assert.Equal(QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, m.UiTyp));
            Assert.Equal(QuaneVelEnumUserinterfaceType.PW_FRM_PRINT, report.UiTyp);
            // the bus master's DTM has no reporting: no print entries, and no error
            Assert.Empty(modem.EndGetMenu(modem.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT, null, null)));
            // A bus without reporting returns an empty print menu, and the error handler must stay
            // empty.
            Assert.Empty(f.Kernel.ErrorHandler.Collection);
        }

        [Fact]
        public void AdditionalFunction_RunsTheFunctionOfTheDtm()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");
            SetParameter(pt101, "UpperRange", "16");
            // The function is picked by its caption; Single throws if no entry has that caption.
            QuaneVelMenuItem factory = pt101.EndGetMenu(pt101.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_ADDITIONAL, null, null)).Single(m => m.Caption == "Load factory values");

            Control control;
            // The function has no window, so initialisation returns false; the control created for
            // it is still disposed here.
            Assert.False(InitWindow(pt101, factory.UiTyp, factory.UiTypInfo, out control));
            control.Dispose();

            Assert.True(f.Save(f.File("plant.PW6")));
            // The data is read after a save, and UpperRange must be 10 there, not the 16 set
            // before the function ran.
            Assert.Equal("10", Parameters(pt101)["UpperRange"]);
        }

        [Fact]
        public void PrintDevice_GivesTheReportOfTheDtm()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode pt101 = f.AddDevice(modem, f.DeviceType, "PT-101");
            QuaneVelMenuItem report = pt101.EndGetMenu(pt101.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT, null, null)).Single();

            // The print stream comes from the print menu entry's UI type and info, and it must
            // contain the text Tag=.
            string stream = pt101.EndGetPrintStream(pt101.BeginGetPrintStream(Guid(), report.UiTyp, report.UiTypInfo, null, null));

            Assert.Contains("Tag=", stream);
        }
    }
}
