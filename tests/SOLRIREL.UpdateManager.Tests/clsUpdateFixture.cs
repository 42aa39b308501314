/*
 * This fixture starts the kernel the way the frame does, against a fresh temp data folder and a
 * fresh HKCU settings key. The key's UpdateManagerServer value points at an in-process HTTP server
 * holding four files: server list, download list, install description and package. The constructor
 * fills the server and writes the key before it starts the kernel. Dispose undoes this in order:
 * kernel, server, key, folder. The static Start, Stop and WaitFor are also called by InstallHost
 * in its own process, and the assembly attribute runs all tests of this assembly one at a time.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Microsoft.Win32;

using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SOLRIREL.UpdateManager.Tests
{
    /// <summary>
    /// The frame's kernel started as the frame starts it, with its data folder in a temporary
    /// directory and its settings key pointing the update manager at the local update server, which
    /// serves a server list, a download list, the install description of one DTM package and the
    /// package.
    /// </summary>
    public class clsUpdateFixture : IDisposable
    {
        /// <summary>
        /// This is the COMPONENT Id of the description, which the tests expect back as TypeId and
        /// use for the GetUpdateInfo lookup.
        /// </summary>
        internal const string CPACKAGEID = "DEMO_DTM";
        internal readonly string DataPath;
        internal readonly string SettingsPath;
        /// <summary>
        /// The marker file is passed to the install script as its second argument; the script
        /// writes its own path into it.
        /// </summary>
        internal readonly string Marker;
        internal readonly clsUpdateServer Server = new clsUpdateServer();
        /// <summary>
        /// MakePackage uses a fixed seed, so each fixture serves the same bytes that the tests
        /// compare the downloaded zip against.
        /// </summary>
        internal readonly byte[] Package = clsUpdateServer.MakePackage();
        /// <summary>
        /// Kernel is not readonly because tests replace it after a restart or set it to null after
        /// stopping it themselves.
        /// </summary>
        internal IQuaneVelKernel Kernel;

        public clsUpdateFixture()
        {
            DataPath = Path.Combine(Path.GetTempPath(), "UpdateManagerTests" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(DataPath);
            Marker = Path.Combine(DataPath, "installed.txt");
            // A Guid-named subkey keeps each fixture's settings apart under HKCU.
            SettingsPath = @"Software\QuaneVel\UpdateManager.Tests\" + Guid.NewGuid().ToString("N");
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(SettingsPath))
            {
                // This is the only setting written: the address of the server list.
                key.SetValue("UpdateManagerServer", Server.BaseUrl + "quanevel/quanevel.pwupd");
            }
            // Each file names the next one by address, from server list to download list to
            // description, and the description names the zip. BaseUrl carries this server's port.
            Server.Add("quanevel/quanevel.pwupd",
                "<PWUPDATEMANAGER><SERVER Id=\"LOCAL\" Caption=\"Local update server\" Vendor=\"QuaneVel\">" +
                "<FILE Address=\"" + Server.BaseUrl + "quanevel/downloads.pwupd\" /></SERVER></PWUPDATEMANAGER>");
            Server.Add("quanevel/downloads.pwupd",
                "<PWUPDATEMANAGER><DOWNLOADITEM Id=\"DEMO\" Caption=\"Demo DTM package\" Vendor=\"QuaneVel\">" +
                "<FILE Address=\"" + Server.BaseUrl + "quanevel/demo.pwupd\" /></DOWNLOADITEM></PWUPDATEMANAGER>");
            Server.Add("quanevel/demo.pwupd", InstallDescription(Server.BaseUrl, Marker));
            Server.Add("quanevel/demo.zip", Package);
            Kernel = Start(DataPath, SettingsPath);
        }

        /// <summary>
        /// The install description of the package (INSTALLITEM file), with a DTM item.
        /// </summary>
        internal static string InstallDescription(string baseurl, string marker)
        {
            // The &quot; entities quote both arguments of CmdLine. $(PATH) is left for the
            // installer to fill, and the marker is the script's second argument.
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n" +
                "<PWUPDATEMANAGER><INSTALLITEM Caption=\"Demo DTM\" Vendor=\"QuaneVel\" LastUpdate=\"2024-05-06 07:08:09\">" +
                "<DESCRIPTION><TEXT>Demo DTM 1.2</TEXT><FILE Address=\"" + baseurl + "quanevel/demo.html\" /></DESCRIPTION>" +
                "<VERSION Version=\"1.2.0\" Date=\"2024-05-06\"><VERSIONINFO_VERSION CheckType=\"REGKEY\"><REGKEY Key=\"HKEY_CURRENT_USER\\Software\\QuaneVel\\DemoDtm\" Item=\"Version\" /></VERSIONINFO_VERSION></VERSION>" +
                "<UPDATECHECK CheckType=\"REGKEY\"><CHECK_REGKEY Key=\"HKEY_CURRENT_USER\\Software\\QuaneVel\\DemoDtm\" Item=\"Version\" CompareType=\"VERSION\" Value=\"1.2.0\" /></UPDATECHECK>" +
                "<COMPONENT Id=\"" + CPACKAGEID + "\" Type=\"ID_DTM\" />" +
                "<DTM DtmId=\"{DEMO-DTM}\" Version=\"1.2.0\" Date=\"2024-05-06\" />" +
                "<INSTALL FileType=\"Zip\" RequiresAdminRights=\"No\" RequiresQuaneVelClose=\"Yes\" Stub=\"/bin/sh\" CmdLine=\"&quot;$(PATH)/install.sh&quot; &quot;" + marker + "&quot;\">" +
                "<FILE Address=\"" + baseurl + "quanevel/demo.zip\" /></INSTALL>" +
                "</INSTALLITEM></PWUPDATEMANAGER>";
        }

        /// <summary>
        /// Loads the kernel by its class name and starts it with the UI kernel, as modMainPW.MainPW
        /// does.
        /// </summary>
        internal static IQuaneVelKernel Start(string datapath, string settingspath)
        {
            // Only CommonAppSettingsPath and KeySettings are answered. Other getters return their
            // type's default, so null for reference types. The settings key is opened read-only.
            IQuaneVelSystemInformation sysinfo = clsInterfaceStandIn.Create<IQuaneVelSystemInformation>(new Dictionary<string, object> {
                { "CommonAppSettingsPath", datapath }, { "KeySettings", Registry.CurrentUser.OpenSubKey(settingspath) } });
            // The UI kernel answers with the system information above and an empty, read-only
            // add-in list.
            IQuaneVelUIKernel uikernel = clsInterfaceStandIn.Create<IQuaneVelUIKernel>(new Dictionary<string, object> {
                { "SystemInformation", sysinfo }, { "AddinCollection", new List<IQuaneVelAddinKernel>().AsReadOnly() } });
            // The kernel is created by name through reflection, from the assembly that holds
            // clsQuaneVelKernel.
            IQuaneVelKernel kernel = (IQuaneVelKernel)typeof(clsQuaneVelKernel).Assembly.CreateInstance("SOLRIREL.clsQuaneVelKernel");
            IQuaneVelKernelInt kernelint = (IQuaneVelKernelInt)kernel;
            // End blocks until initialisation has finished, so the kernel is ready when it is
            // returned.
            kernelint.EndInitialise(kernelint.BeginInitialise(uikernel, null, null));
            return kernel;
        }

        internal static void Stop(IQuaneVelKernel kernel)
        {
            IQuaneVelKernelInt kernelint = (IQuaneVelKernelInt)kernel;
            kernelint.EndTerminate(kernelint.BeginTerminate(null, null));
        }

        /// <summary>
        /// This property reads the current Kernel each time, so after a test replaces Kernel it
        /// returns the new kernel's update manager.
        /// </summary>
        internal IQuaneVelUpdateManager UpdateManager { get { return Kernel.UpdateManager; } }

        internal void Refresh()
        {
            Assert.True(UpdateManager.EndRefresh(UpdateManager.BeginRefresh(false, null, null)));
        }

        /// <summary>
        /// The condition is checked before the deadline, so a condition that already holds returns
        /// at once. Otherwise it is polled every 50 ms of wall-clock time, by default for up to 20
        /// s.
        /// </summary>
        internal static bool WaitFor(Func<bool> condition, int seconds = 20)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!condition())
            {
                if (DateTime.Now > end) return false;
                Thread.Sleep(50);
            }
            return true;
        }

        public void Dispose()
        {
            // Kernel is null when a test has already stopped it.
            if (Kernel != null) Stop(Kernel);
            Server.Dispose();
            // Passing false keeps a key that is already missing from throwing.
            Registry.CurrentUser.DeleteSubKeyTree(SettingsPath, false);
            // An IOException here, such as a file still open, is swallowed so that cleanup cannot
            // fail the test.
            try { Directory.Delete(DataPath, true); } catch (IOException) { }
        }
    }
}
