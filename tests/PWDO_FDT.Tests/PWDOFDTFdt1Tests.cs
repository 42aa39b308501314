using System.Linq;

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
        private readonly clsAddinFixture f = new clsAddinFixture("1");

        public void Dispose() { f.Dispose(); }

        private IQuaneVelCatalogueNode Type(string name)
        {
            return f.Kernel.Catalogue.Collection.Single(n => n.Name == name);
        }

        [Fact]
        public void Read_KeepsTheDataOfTheConnectedDevice()
        {
            IQuaneVelProject project = f.Kernel.Project;
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");
            IQuaneVelProjectNode tt = f.AddDevice(bus, Type("Simulated temperature transmitter (FDT 1.2)"), "TT-101");

            Assert.True(project.EndConnectNode(project.BeginConnectNode(clsGuid.GetGuid(false), bus.Id, true, true, null, null)));
            Assert.True(project.EndUploadNode(project.BeginUploadNode(clsGuid.GetGuid(false), tt.Id, false, true, null, null)));
            Assert.Contains("DtmDeviceType", f.Data(tt));
        }

        [Fact]
        public void SaveCloseOpen_GivesTheReadDeviceAndItsDataBack()
        {
            IQuaneVelProject project = f.Kernel.Project;
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");
            IQuaneVelProjectNode tt = f.AddDevice(bus, Type("Simulated temperature transmitter (FDT 1.2)"), "TT-101");
            Assert.True(project.EndConnectNode(project.BeginConnectNode(clsGuid.GetGuid(false), bus.Id, true, true, null, null)));
            Assert.True(project.EndUploadNode(project.BeginUploadNode(clsGuid.GetGuid(false), tt.Id, false, true, null, null)));
            string data = System.Text.RegularExpressions.Regex.Match(f.Data(tt), "dtmPersistStream[^>]*value=\"[0-9A-F]+\"").Value;
            string file = f.File("plant.PW6");

            Assert.True(f.Save(file));
            Assert.True(f.New());
            Assert.True(f.Open(file));

            IQuaneVelProjectNode root = f.Kernel.Project.Collection.Single(n => n.Parents.Count == 0);
            IQuaneVelProjectNode child = root.Children.Single();
            Assert.True(root.Loaded);
            Assert.True(child.Loaded);
            Assert.Equal("TT-101", child.Tagname);
            Assert.NotEmpty(data);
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

            Assert.Equal(QuaneVelEnumProjectNodeDiagnosisState.DIAGNOSIS_ACTIVE, ((IQuaneVelProjectNodeDiagnosis)tt).State);
        }

        [Fact]
        public void FunctionMenu_OfTheBusMasterWithoutFunctions_IsEmpty()
        {
            IQuaneVelProjectNode bus = f.AddDevice(null, Type("Simulated bus master (FDT 1.2)"), "BUS1");

            Assert.Empty(bus.EndGetMenu(bus.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE_ADDITIONAL, null, null)));
            Assert.Empty(f.Kernel.ErrorHandler.Collection);
        }
    }
}
