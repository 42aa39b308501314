using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using PWUtil5;
using Xunit;

namespace PWDO_FDT.Tests
{
    /// <summary>
    /// The device jobs of the frame's menus, through the kernel, the add-in and the FDT runtime
    /// with the stand-in FDT 2 DTM.
    /// </summary>
    public class PWDOFDTJobTests : IDisposable
    {
        private readonly clsAddinFixture f = new clsAddinFixture();

        public void Dispose() { f.Dispose(); }

        private IQuaneVelProject Project { get { return f.Kernel.Project; } }

        private static string Guid() { return clsGuid.GetGuid(false); }

        /// <summary>
        /// The window of a node as the frame asks for it (modUseCase.GetUserInterfaceProgId).
        /// </summary>
        private static QuaneVelUserInterfaceInformation UiInfo(IQuaneVelProjectNode node, QuaneVelEnumUserinterfaceType typ, string typinfo)
        {
            IQuaneVelControlInformation ctrlinfo = (IQuaneVelControlInformation)node;
            return ctrlinfo.EndGetUserInterfaceInfo(ctrlinfo.BeginGetUserInterfaceInfo(typ, typinfo, null, null));
        }

        private bool Connect(IQuaneVelProjectNode node, bool children)
        {
            return Project.EndConnectNode(Project.BeginConnectNode(Guid(), node.Id, children, true, null, null));
        }

        [Fact]
        public void ScanDeviceCatalogue_ListsTheDeviceTypesOfTheDtmCatalog()
        {
            IQuaneVelCatalogueNode device = f.DeviceType;

            Assert.Same(f.Addin, device.DeviceObject);
            Assert.NotEqual("", device.Name);
            Assert.NotEqual("", device.Vendor);
            Assert.NotEqual("", device.DeviceTypeVersion);
            Assert.Contains(device.RequiredProtocols, p => f.CommunicationType.SupportedProtocols.Any(s => s.Id == p.Id));
            Assert.True(device.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_CONNECT));
        }

        [Fact]
        public void AddDevice_GoesWhereTheTopologyAllowsIt()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, f.DeviceType, "FT-101");

            Assert.True(modem.Loaded);
            Assert.Same(modem, ft101.Parents.Single());
            Assert.Contains("DtmNode", f.Data(ft101));
            Assert.Null(f.AddDevice(null, f.DeviceType, "FT-102"));
            Assert.Equal(2, Project.Collection.Count);
        }

        [Fact]
        public void ConnectReadDisconnect_GoOnlineWithTheDevice()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, f.DeviceType, "FT-101");

            Assert.True(Connect(modem, true));
            Assert.Equal(QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE, ft101.OnlineState);
            Assert.True(Project.EndUploadNode(Project.BeginUploadNode(Guid(), ft101.Id, false, true, null, null)));
            Assert.True(Project.EndDisconnectNode(Project.BeginDisconnectNode(Guid(), "", true, null, null)));
            Assert.Equal(QuaneVelEnumNodeOnlineState.ID_OSTATE_NOCONNECTION, modem.OnlineState);
        }

        [Fact]
        public void WriteThenRead_GivesTheSameData()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, f.DeviceType, "FT-101");
            Assert.True(Connect(modem, true));
            string written = f.Data(ft101);

            Assert.True(Project.EndDownloadNode(Project.BeginDownloadNode(Guid(), ft101.Id, false, true, null, null)));
            Assert.True(Project.EndUploadNode(Project.BeginUploadNode(Guid(), ft101.Id, false, true, null, null)));

            Assert.Equal(written, f.Data(ft101));
        }

        [Fact]
        public void DiagnosisUpdate_ReadsTheStateOfTheConnectedDevice()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, f.DeviceType, "FT-101");
            IQuaneVelDiagnosis diagnosis = f.Kernel.Diagnosis;

            Assert.True(diagnosis.EndDiagnosisUpdate(diagnosis.BeginDiagnosisUpdate(Guid(), Project.Collection, false, 0, null, null)));
            Assert.Equal(QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED, ((IQuaneVelProjectNodeDiagnosis)ft101).State);
            Assert.True(Connect(modem, true));
            Assert.True(diagnosis.EndDiagnosisUpdate(diagnosis.BeginDiagnosisUpdate(Guid(), Project.Collection, false, 0, null, null)));

            Assert.NotEqual(QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED, ((IQuaneVelProjectNodeDiagnosis)ft101).State);
        }

        [Fact]
        public void SaveCloseOpen_GivesTheDevicesAndTheirDataBack()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, f.DeviceType, "FT-101");
            string data = f.Data(ft101);
            string file = f.File("plant.PW6");

            Assert.True(f.Save(file));
            Assert.True(f.New());
            Assert.True(f.Open(file));

            IQuaneVelProjectNode root = Project.Collection.Single(n => n.Parents.Count == 0);
            IQuaneVelProjectNode child = root.Children.Single();
            Assert.True(root.Loaded);
            Assert.True(child.Loaded);
            Assert.Equal("FT-101", child.Tagname);
            Assert.Equal(data, f.Data(child));
            Assert.True(Connect(root, true));
        }

        [Fact]
        public void OpenProject_WhoseDtmIsNotInstalled_GivesTheAddinsMessage()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            string file = f.File("plant.PW6");
            Assert.True(f.Save(file));
            string typeid = f.CommunicationType.Id.Trim('{', '}');
            File.WriteAllText(file, Regex.Replace(File.ReadAllText(file), typeid, System.Guid.NewGuid().ToString(), RegexOptions.IgnoreCase));

            Assert.True(f.Open(file));

            Assert.False(Project.Collection.Single().Loaded);
            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("DtmNotInstalled"));
        }

        [Fact]
        public void OpenProject_WithDataThatIsNoDevice_GivesInvalidProjectFile()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            modem.EndSetPersistentData(modem.BeginSetPersistentData(Guid(), f.Addin, "<Other/>", null, null));
            string file = f.File("plant.PW6");
            f.Save(file);

            f.Open(file);

            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("InvalidProjectFile"));
        }

        [Fact]
        public void DeleteDevice_RemovesItsDtm()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem, f.DeviceType, "FT-101");

            Assert.True(Project.EndRemoveProjectNode(Project.BeginRemoveProjectNode(Guid(), modem.Id, null, null)));

            Assert.Empty(Project.Collection);
            Assert.NotNull(f.AddDevice(null, f.CommunicationType, "MODEM1"));
        }

        [Fact]
        public void MoveDevice_FollowsTheTopology_AndGoesBackWhereItIsNotAllowed()
        {
            IQuaneVelProjectNode modem1 = f.AddDevice(null, f.CommunicationType, "MODEM1");
            IQuaneVelProjectNode modem2 = f.AddDevice(null, f.CommunicationType, "MODEM2");
            IQuaneVelProjectNode ft101 = f.AddDevice(modem1, f.DeviceType, "FT-101");

            Assert.True(Project.EndMoveProjectNode(Project.BeginMoveProjectNode(Guid(), ft101.Id, modem2.Id, null, null)));
            Assert.Same(modem2, ft101.Parents.Single());
            Assert.Empty(f.UIKernel.Messages);

            Project.EndMoveProjectNode(Project.BeginMoveProjectNode(Guid(), ft101.Id, "", null, null));
            Assert.Same(modem2, ft101.Parents.Single());
            Assert.Contains(f.UIKernel.Messages, m => m.StartsWith("MoveDtmFailed"));
        }

        [Fact]
        public void ExchangeDevice_GivesTheNodeANewDtmOfTheOtherType()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            string old = f.Data(modem);

            string id = Project.EndExchangeProjectNode(Project.BeginExchangeProjectNode(Guid(), modem.Id, f.CommunicationType.Id, null, null));

            Assert.Equal(modem.Id, id);
            Assert.True(modem.Loaded);
            Assert.NotEqual(old, f.Data(modem));
        }

        [Fact]
        public void SetTagname_IsTheDtmsTag()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");

            modem.EndSetTagname(modem.BeginSetTagname(Guid(), "MODEM-A", null, null));
            string file = f.File("plant.PW6");
            f.Save(file);
            f.Open(file);

            Assert.Equal("MODEM-A", Project.Collection.Single().Tagname);
            Assert.Contains("MODEM-A", f.Data(Project.Collection.Single()));
        }

        [Fact]
        public void EditWindow_HostsTheUserInterfaceOfTheDtm()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");
            QuaneVelUserInterfaceInformation info = UiInfo(modem, QuaneVelEnumUserinterfaceType.PW_FRM_EDIT, "");
            string[] progid = info.AssemblyClassname.Split('|');

            using (Control control = (Control)System.Reflection.Assembly.LoadFrom(progid[0]).CreateInstance(progid[1]))
            {
                IQuaneVelControl pwcontrol = (IQuaneVelControl)control;
                Assert.True(pwcontrol.EndInitialise(pwcontrol.BeginInitialise(null, modem, QuaneVelEnumUserinterfaceType.PW_FRM_EDIT, "", null, null)));
                Assert.NotEmpty(control.Controls.Cast<Control>());
                Assert.True(pwcontrol.EndUnload(pwcontrol.BeginUnload(null, null)));
            }
        }

        [Fact]
        public void DeviceMenus_OfferParameterFunctionsAndReport()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");

            QuaneVelMenuItem parameter = modem.EndGetMenu(modem.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE, null, null)).Single();
            QuaneVelMenuItem report = modem.EndGetMenu(modem.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT, null, null)).First();
            IList<QuaneVelMenuItem> functions = modem.EndGetMenu(modem.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_ADDITIONAL, null, null));

            Assert.NotNull(UiInfo(modem, parameter.UiTyp, parameter.UiTypInfo));
            Assert.NotEmpty(functions);
            Assert.All(functions, m => Assert.Equal(QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, m.UiTyp));
            Assert.Equal(QuaneVelEnumUserinterfaceType.PW_FRM_PRINT, report.UiTyp);
        }

        [Fact]
        public void PrintDevice_GivesTheReportOfTheDtm()
        {
            IQuaneVelProjectNode modem = f.AddDevice(null, f.CommunicationType, "MODEM1");

            QuaneVelMenuItem report = modem.EndGetMenu(modem.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT, null, null)).First();

            string stream = modem.EndGetPrintStream(modem.BeginGetPrintStream(Guid(), report.UiTyp, report.UiTypInfo, null, null));

            Assert.False(string.IsNullOrEmpty(stream));
        }
    }
}
