using System;
using System.IO;
using System.Linq;
using Microsoft.Win32;

using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using PWUtil5;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PWDO_FDT.Tests
{
    /// <summary>
    /// The frame's start as modMainPW.MainPW does it: the kernel is created by its class name and
    /// started, then the add-in is loaded from its registry section (PATH/OBJECT, with the runtime
    /// frame's configuration) and initialised, and the device catalogue is scanned. The runtime
    /// finds the stand-in DTMs of the FDT 2 runtime (and of the FDT 3 one) where they are installed for the test.
    /// </summary>
    public class clsAddinFixture : IDisposable
    {
        internal readonly string DataPath;
        internal readonly string RegistryPath = "Software\\QuaneVel\\PWDO_FDT.Tests\\" + Guid.NewGuid().ToString("N") + "\\";
        internal readonly clsUIKernelDouble UIKernel;
        internal IQuaneVelKernel Kernel;
        internal IQuaneVelAddinKernel Addin;
        private readonly System.Threading.SynchronizationContext m_Context;

        public clsAddinFixture() : this("2")
        {
        }

        /// <summary>
        /// The runtime with the FDT versions given ("1", "2", "3"; the stand-in FDT 3 installation in its own folder).
        /// </summary>
        internal clsAddinFixture(string versions)
        {
            DataPath = Path.Combine(Path.GetTempPath(), "PWDO_FDTTests" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(DataPath);
            string folder = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar);
            string dtmfolder = Path.Combine(DataPath, "dtm");
            string fdt3folder = Path.Combine(DataPath, "fdt3");
            SimDtmFdt2.SimDtmFdt2Deployment.Deploy(dtmfolder);
            SimDtmFdt3.SimDtmFdt3Deployment.Deploy(fdt3folder);
            if (versions.Contains("1")) SimDtmFdt1.SimDtmFdt1Deployment.Deploy();
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(RegistryPath + "PWADDIN\\" + GlobalConsts.CDESCRIPTOR_ID_PWDO_FDT))
            {
                key.SetValue("PATH", Path.Combine(folder, "PWDO_FDT.dll"));
                key.SetValue("OBJECT", "clsPWDOFDT.PWDO_FDT");
                key.SetValue("RuntimeFrameConfig", "<configuration><appSettings><settings>" +
                                                   "<add key=\"EnabledFdtVersions\" value=\"" + versions + "\"/>" +
                                                   "<add key=\"LocalManifestRoot\" value=\"" + fdt3folder + "\"/>" +
                                                   "<add key=\"AppDomainCreationMode\" value=\"Off\"/>" +
                                                   "<add key=\"AdditionalFdt2DtmPath\" value=\"" + dtmfolder + "\"/>" +
                                                   "</settings></appSettings></configuration>");
            }
            UIKernel = new clsUIKernelDouble(DataPath, RegistryPath);
            // the thread of the frame's windows (clsQuaneVelApplication): waits on it go on handling its
            // messages, and the runtime started on it shows the DTMs' user interfaces there
            AsyncResultNoResult.GUIThread = System.Threading.Thread.CurrentThread;
            m_Context = System.Threading.SynchronizationContext.Current;
            System.Threading.SynchronizationContext.SetSynchronizationContext(new System.Windows.Forms.WindowsFormsSynchronizationContext());

            Kernel = (IQuaneVelKernel)typeof(SOLRIREL.clsQuaneVelKernel).Assembly.CreateInstance("SOLRIREL.clsQuaneVelKernel");
            UIKernel.Kernel = Kernel;
            IQuaneVelKernelInt kernelint = (IQuaneVelKernelInt)Kernel;
            Assert.True(kernelint.EndInitialise(kernelint.BeginInitialise(UIKernel, null, null)));

            string section = RegistryPath + "PWADDIN";
            string path = (string)clsRegistry.GetRegValue(Registry.LocalMachine, section, GlobalConsts.CDESCRIPTOR_ID_PWDO_FDT, "PATH", "");
            string obj = (string)clsRegistry.GetRegValue(Registry.LocalMachine, section, GlobalConsts.CDESCRIPTOR_ID_PWDO_FDT, "OBJECT", "");
            string cls = clsStringUtil.NextString(ref obj, ".");
            Addin = (IQuaneVelAddinKernel)System.Reflection.Assembly.LoadFrom(path).CreateInstance(obj + "." + cls);
            Assert.True(Addin.EndInitialise(Addin.BeginInitialise(UIKernel, null, null)));
            UIKernel.Addins.Add(Addin);

            Assert.True(Action.EndScanDeviceCatalogue(Action.BeginScanDeviceCatalogue(clsGuid.GetGuid(false), null, null)));
        }

        internal IQuaneVelAction Action { get { return (IQuaneVelAction)Kernel; } }

        internal string File(string name) { return Path.Combine(DataPath, name); }

        /// <summary>
        /// The device types of the stand-in DTM: the communication DTM offers the protocol that
        /// the device DTM requires.
        /// </summary>
        internal IQuaneVelCatalogueNode CommunicationType
        {
            get { return Kernel.Catalogue.Collection.First(n => n.SupportedProtocols.Count > 0); }
        }

        internal IQuaneVelCatalogueNode DeviceType
        {
            get { return Kernel.Catalogue.Collection.First(n => n.RequiredProtocols.Count > 0); }
        }

        /// <summary>
        /// Adds a device as the frame's PWPO.Action.ProjectAddCatalogueNode does; null when the
        /// kernel refuses it.
        /// </summary>
        internal IQuaneVelProjectNode AddDevice(IQuaneVelProjectNode parent, IQuaneVelCatalogueNode devicetype, string tagname)
        {
            IQuaneVelProject project = Kernel.Project;
            string id = project.EndAddProjectNodeFromCatalogue(project.BeginAddProjectNodeFromCatalogue(clsGuid.GetGuid(false), parent == null ? "" : parent.Id, devicetype.Id, null, null));
            IQuaneVelProjectNode node = project.GetProjectNode(id);
            if (node != null) node.EndSetTagname(node.BeginSetTagname(clsGuid.GetGuid(false), tagname, null, null));
            return node;
        }

        internal string Data(IQuaneVelProjectNode node)
        {
            return node.EndGetPersistentData(node.BeginGetPersistentData(clsGuid.GetGuid(false), Addin, null, null));
        }

        internal bool Save(string name)
        {
            return Action.EndSaveProject(Action.BeginSaveProject(clsGuid.GetGuid(false), name, false, null, null));
        }

        internal bool Open(string name)
        {
            return Action.EndOpenProject(Action.BeginOpenProject(clsGuid.GetGuid(false), name, QuaneVelEnumSaveMode.ID_SAVE_NO, null, null));
        }

        internal bool New()
        {
            return Action.EndNewProject(Action.BeginNewProject(clsGuid.GetGuid(false), "", QuaneVelEnumSaveMode.ID_SAVE_NO, null, null));
        }

        public void Dispose()
        {
            if (Kernel != null)
            {
                IQuaneVelKernelInt kernelint = (IQuaneVelKernelInt)Kernel;
                kernelint.EndTerminate(kernelint.BeginTerminate(null, null));
            }
            if (Addin != null) Addin.EndUnload(Addin.BeginUnload(null, null));
            Registry.LocalMachine.DeleteSubKeyTree(RegistryPath.TrimEnd('\\'), false);
            try { Directory.Delete(DataPath, true); } catch (IOException) { }
            System.Threading.SynchronizationContext.SetSynchronizationContext(m_Context);
        }
    }
}
