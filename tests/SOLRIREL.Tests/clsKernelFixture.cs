/*
 * Starts a real kernel for each test and wraps the kernel calls the tests repeat. The constructor
 * makes a unique temporary data folder and builds the UI kernel double around it, with the
 * device-object double as its only add-in. It then starts the kernel and scans the catalogue.
 * Start can be called again to bring up a new kernel with the same UI kernel. The assembly
 * attribute runs all tests one after another, and Dispose terminates whichever kernel is current
 * and deletes the folder.
 */
using System;
using System.IO;
using System.Linq;

using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using PWUtil5;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SOLRIREL.Tests
{
    /// <summary>
    /// The kernel as the frame starts it (modMainPW.MainPW): created by its class name, started
    /// with the UI kernel, which holds a loaded device-object add-in; the device catalogue is
    /// scanned as Extras > device catalogue does it.
    /// </summary>
    public class clsKernelFixture : IDisposable
    {
        internal readonly string DataPath;
        internal readonly clsUIKernelDouble UIKernel;
        internal readonly clsDeviceObjectDouble DeviceObject = new clsDeviceObjectDouble();
        internal IQuaneVelKernel Kernel;

        public clsKernelFixture()
        {
            // A GUID in N format (32 hex digits, no hyphens) keeps the folders of separate
            // fixtures apart.
            DataPath = Path.Combine(Path.GetTempPath(), "SOLRIRELTests" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(DataPath);
            UIKernel = new clsUIKernelDouble(DataPath);
            // The add-in is in the list before Start, so it is already present when the kernel is
            // initialised.
            UIKernel.Addins.Add(DeviceObject);
            Kernel = Start();
            // The catalogue must be scanned before AddDevice can find device types by name through
            // CatalogueNode.
            Assert.True(Action.EndScanDeviceCatalogue(Action.BeginScanDeviceCatalogue(clsGuid.GetGuid(false), null, null)));
        }

        internal IQuaneVelKernel Start()
        {
            // Created by reflection from the assembly that holds clsQuaneVelKernel, using its full
            // type name. The result is used both as the public and as the internal kernel
            // interface.
            IQuaneVelKernel kernel = (IQuaneVelKernel)typeof(clsQuaneVelKernel).Assembly.CreateInstance("SOLRIREL.clsQuaneVelKernel");
            IQuaneVelKernelInt kernelint = (IQuaneVelKernelInt)kernel;
            Assert.True(kernelint.EndInitialise(kernelint.BeginInitialise(UIKernel, null, null)));
            return kernel;
        }

        internal void Stop()
        {
            IQuaneVelKernelInt kernelint = (IQuaneVelKernelInt)Kernel;
            // Kernel keeps its value after Stop. Dispose stops whatever Kernel holds, so a test
            // that stops the kernel assigns a new one from Start.
            kernelint.EndTerminate(kernelint.BeginTerminate(null, null));
        }

        internal IQuaneVelAction Action { get { return (IQuaneVelAction)Kernel; } }

        internal string File(string name) { return Path.Combine(DataPath, name); }

        internal IQuaneVelCatalogueNode CatalogueNode(string name)
        {
            // First throws InvalidOperationException when no catalogue node has this name, for
            // example before the catalogue is scanned.
            return Kernel.Catalogue.Collection.First(n => n.Name == name);
        }

        /// <summary>
        /// Adds a device as the frame's PWPO.Action.ProjectAddCatalogueNode hands it on.
        /// </summary>
        internal IQuaneVelProjectNode AddDevice(IQuaneVelProjectNode parent, string devicetype, string tagname)
        {
            IQuaneVelProject project = Kernel.Project;
            // A null parent adds the device at top level, passed as an empty parent id. The call
            // returns the new node's id, which is then looked up to set the tagname.
            string id = project.EndAddProjectNodeFromCatalogue(project.BeginAddProjectNodeFromCatalogue(clsGuid.GetGuid(false), parent == null ? "" : parent.Id, CatalogueNode(devicetype).Id, null, null));
            IQuaneVelProjectNode node = project.GetProjectNode(id);
            node.EndSetTagname(node.BeginSetTagname(clsGuid.GetGuid(false), tagname, null, null));
            return node;
        }

        internal bool Save(string name)
        {
            return Action.EndSaveProject(Action.BeginSaveProject(clsGuid.GetGuid(false), name, false, null, null));
        }

        internal bool Open(string name)
        {
            return Action.EndOpenProject(Action.BeginOpenProject(clsGuid.GetGuid(false), name, JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_NO, null, null));
        }

        internal bool New()
        {
            return Action.EndNewProject(Action.BeginNewProject(clsGuid.GetGuid(false), "", JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_NO, null, null));
        }

        public void Dispose()
        {
            if (Kernel != null) Stop();
            // Only IOException is ignored, for instance when a file in the folder is still open,
            // and in that case the folder stays behind.
            try { Directory.Delete(DataPath, true); } catch (IOException) { }
        }
    }
}
