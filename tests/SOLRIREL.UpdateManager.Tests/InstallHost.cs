using System;
using System.Linq;

using JALREFEN.Interfaces;

namespace SOLRIREL.UpdateManager.Tests
{
    /// <summary>
    /// Host program of the install test. The update manager starts PWUpdateInstaller.exe from the
    /// folder of the running program, which in a test run is the test host's: this program runs from
    /// the test's output folder, beside the installer. It starts the kernel on the given data folder
    /// and settings, waits until the update manager has read its local update file and installs the
    /// package listed there.
    /// </summary>
    public static class InstallHost
    {
        public static int Main(string[] args)
        {
            IQuaneVelKernel kernel = clsUpdateFixture.Start(args[0], args[1]);
            IQuaneVelUpdateManager updatemanager = kernel.UpdateManager;
            if (!clsUpdateFixture.WaitFor(() => updatemanager.Collection.Count > 0)) return 2;
            IQuaneVelUpdateInfo item = updatemanager.Collection.First();
            updatemanager.EndInstall(updatemanager.BeginInstall(item, null, null));
            Console.WriteLine(item.Error);
            clsUpdateFixture.Stop(kernel);
            return string.IsNullOrEmpty(item.Error) ? 0 : 1;
        }
    }
}
