/*
 * Runs device jobs on FDT 3 device types, with a gateway as the root node and a device below it.
 * The type names come from SimDtmFdt3Ids. One test opens the device's parameter window, checks
 * what it hosts, and waits for it to empty after unload. The other saves, starts a new project and
 * reopens it, then connects the restored nodes.
 */
using System.Linq;
using System.Windows.Forms;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using PWUtil5;
using SimDtmFdt3;
using Xunit;

namespace PWDO_FDT.Tests
{
    /// <summary>
    /// The device jobs on an FDT 3 DTM (the stand-in SimDtmFdt3), where the add-in's path differs
    /// from that of an FDT 2 DTM.
    /// </summary>
    public class PWDOFDTFdt3Tests : System.IDisposable
    {
        /// <summary>
        /// A new fixture is made for each test instance, and Dispose releases it after the test.
        /// </summary>
        private readonly clsAddinFixture f = new clsAddinFixture("3");

        public void Dispose() { f.Dispose(); }

        private IQuaneVelCatalogueNode Type(string name)
        {
            return f.Kernel.Catalogue.Collection.Single(n => n.Name == name);
        }

        [Fact]
        public void ParameterWindow_HostsTheWebUiOfTheDtm_AndCloses()
        {
            IQuaneVelProjectNode bus = f.AddDevice(null, Type(SimDtmFdt3Ids.GatewayTypeName), "BUS3");
            IQuaneVelProjectNode pt301 = f.AddDevice(bus, Type(SimDtmFdt3Ids.DeviceTypeName), "PT-301");
            // The device menu must offer exactly one entry, whose UI type and info open the
            // window.
            QuaneVelMenuItem parameter = pt301.EndGetMenu(pt301.BeginGetMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE, null, null)).Single();

            Control control = PWDOFDTJobTests.OpenWindow(pt301, parameter.UiTyp, parameter.UiTypInfo);

            // The window must hold exactly one child, and it must be a Panel.
            Assert.IsType<Panel>(control.Controls.Cast<Control>().Single());
            IQuaneVelControl pwcontrol = (IQuaneVelControl)control;
            Assert.True(pwcontrol.EndUnload(pwcontrol.BeginUnload(null, null)));
            // the runtime closes the web UI and then its window, on the frame's thread
            System.DateTime end = System.DateTime.Now.AddSeconds(10);
            while (control.Controls.Count > 0 && System.DateTime.Now < end) Application.DoEvents();
            // The loop above pumps this thread's message queue with Application.DoEvents for up to
            // ten seconds, stopping early once the children are gone; if any remain after that,
            // this check fails.
            Assert.Empty(control.Controls);
            control.Dispose();
        }

        [Fact]
        public void SaveCloseOpen_GivesTheDevicesBack_AndTheyConnect()
        {
            IQuaneVelProjectNode bus = f.AddDevice(null, Type(SimDtmFdt3Ids.GatewayTypeName), "BUS3");
            f.AddDevice(bus, Type(SimDtmFdt3Ids.DeviceTypeName), "PT-301");
            string file = f.File("plant.PW6");

            Assert.True(f.Save(file));
            Assert.True(f.New());
            Assert.True(f.Open(file));

            IQuaneVelProjectNode root = f.Kernel.Project.Collection.Single(n => n.Parents.Count == 0);
            IQuaneVelProjectNode child = root.Children.Single();
            Assert.True(child.Loaded);
            Assert.Equal("PT-301", child.Tagname);
            // Connecting the restored root with its children must put the restored device in the
            // connected online state.
            Assert.True(f.Kernel.Project.EndConnectNode(f.Kernel.Project.BeginConnectNode(clsGuid.GetGuid(false), root.Id, true, true, null, null)));
            Assert.Equal(QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE, child.OnlineState);
        }
    }
}
