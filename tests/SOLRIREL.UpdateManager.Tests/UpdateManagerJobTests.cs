/*
 * These tests drive the kernel's update manager through its Begin/End pairs against the fixture's
 * local HTTP server, with a fresh fixture per test that is disposed afterwards. Download refreshes
 * and brings the package to ID_AVAILABLE. Closed tells when a paused transfer has let go of its
 * partial file. The pause tests make the server stop halfway through the package, so a download
 * can be paused and then resumed. The install test stops the kernel and runs InstallHost as a
 * separate mono process, with its own temp folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;

using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using Xunit;

namespace SOLRIREL.UpdateManager.Tests
{
    /// <summary>
    /// The update manager's jobs, reached through the frame's kernel (IQuaneVelKernel.UpdateManager).
    /// </summary>
    public class UpdateManagerJobTests : IDisposable
    {
        /// <summary>
        /// Because xUnit creates one instance per test, each test gets its own data folder,
        /// settings key, server and started kernel.
        /// </summary>
        private readonly clsUpdateFixture f = new clsUpdateFixture();

        public void Dispose() { f.Dispose(); }

        /// <summary>
        /// The state is polled after the End call returns, because the transfer goes on after that,
        /// as the pause tests rely on.
        /// </summary>
        private IQuaneVelUpdateInfo Download()
        {
            f.Refresh();
            IQuaneVelUpdateInfo item = f.UpdateManager.Collection.Single();
            Assert.True(f.UpdateManager.EndStartResumeDownload(f.UpdateManager.BeginStartResumeDownload(item, null, null)));
            Assert.True(clsUpdateFixture.WaitFor(() => item.DownloadState == QuaneVelEnumUpdateInfoDownloadState.ID_AVAILABLE));
            return item;
        }

        /// <summary>
        /// Opening with FileShare.None succeeds only when no other handle holds the file. A sharing
        /// failure, or a missing file (FileNotFoundException is an IOException), returns false.
        /// </summary>
        private static bool Closed(string file)
        {
            try
            {
                using (File.Open(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None)) { }
                return true;
            }
            catch (IOException)
            {
                return false;
            }
        }

        [Fact]
        public void Refresh_FromTheUpdateServer_ListsItsPackages()
        {
            // A fresh data folder holds no list from an earlier refresh.
            Assert.Empty(f.UpdateManager.Collection);

            f.Refresh();

            IQuaneVelUpdateInfo item = Assert.Single(f.UpdateManager.Collection);
            Assert.Equal(new[] { "Demo DTM package", "QuaneVel", "1.2.0", "Demo DTM 1.2", clsUpdateFixture.CPACKAGEID },
                new[] { item.Name, item.Vendor, item.InstallVersion, item.VersionDescription, item.TypeId });
            Assert.Equal(new DateTime(2024, 5, 6), item.InstallVersionDate);
            Assert.Equal(QuaneVelEnumUpdateInfoInstallState.ID_NOT_INSTALLED, item.InstallState);
            Assert.Equal(QuaneVelEnumUpdateInfoDownloadState.ID_NOT_DOWNLOADED, item.DownloadState);
            // The lookup by type and id returns the very object that is in Collection, not a copy
            // with the same values.
            Assert.Same(item, f.UpdateManager.GetUpdateInfo(QuaneVelEnumUpdateInfoType.ID_DTM, clsUpdateFixture.CPACKAGEID));
            Assert.True(f.UpdateManager.LastUpdate > DateTime.Now.AddMinutes(-1));
            // The refresh reads the server list, the download list and the description in that
            // order, and requests no package.
            Assert.Equal(new[] { "GET quanevel/quanevel.pwupd", "GET quanevel/downloads.pwupd", "GET quanevel/demo.pwupd" }, f.Server.Requests);
        }

        [Fact]
        public void Start_ReadsTheLocalUpdateFileOfTheLastRefresh()
        {
            // Disposing the server after the refresh means the restarted kernel can only get its
            // list from what the refresh left in the data folder.
            f.Refresh();
            clsUpdateFixture.Stop(f.Kernel);
            f.Server.Dispose();

            // Kernel is reassigned so that the fixture's Dispose stops the new kernel.
            f.Kernel = clsUpdateFixture.Start(f.DataPath, f.SettingsPath);

            // The count is polled because the list can fill after Start has returned.
            Assert.True(clsUpdateFixture.WaitFor(() => f.UpdateManager.Collection.Count == 1));
            Assert.Equal("Demo DTM package", f.UpdateManager.Collection[0].Name);
            Assert.NotNull(f.UpdateManager.LastUpdate);
        }

        [Fact]
        public void Download_PausedAndResumed_FetchesTheRestByRange()
        {
            f.Refresh();
            IQuaneVelUpdateInfo item = f.UpdateManager.Collection.Single();
            // With Hold set, the server sends the first half of a whole-file request and then
            // waits on this event.
            f.Server.Hold = new ManualResetEventSlim();
            string cache = Path.Combine(f.DataPath, "UpdateManager", "Files");

            Assert.True(f.UpdateManager.EndStartResumeDownload(f.UpdateManager.BeginStartResumeDownload(item, null, null)));
            // 40 % lies below the half the server sends, so progress reaches it while the server
            // is holding.
            Assert.True(clsUpdateFixture.WaitFor(() => item.DownloadProgress >= 40));
            Assert.True(f.UpdateManager.EndPauseDownload(f.UpdateManager.BeginPauseDownload(item, null, null)));
            Assert.Equal(QuaneVelEnumUpdateInfoDownloadState.ID_PAUSED, item.DownloadState);
            // The aborted transfer has ended once it has closed its file.
            string part = Directory.GetFiles(cache, "*.tmp").Single();
            // If the file were still open, its length could still grow and the resume could clash
            // with the old transfer.
            Assert.True(clsUpdateFixture.WaitFor(() => Closed(part)));
            long received = new FileInfo(part).Length; // at least 40 %, at most the half the server sent
            // Set releases the held request, which then writes to a client that has gone. Clearing
            // Hold keeps the resume request from being held; the waiting request had already
            // copied the event.
            f.Server.Hold.Set();
            f.Server.Hold = null;
            Assert.True(f.UpdateManager.EndStartResumeDownload(f.UpdateManager.BeginStartResumeDownload(item, null, null)));

            // item.Error is the failure message if the wait times out.
            Assert.True(clsUpdateFixture.WaitFor(() => item.DownloadState == QuaneVelEnumUpdateInfoDownloadState.ID_AVAILABLE), item.Error);
            Assert.Equal("", item.Error);
            Assert.Equal(f.Package, File.ReadAllBytes(Directory.GetFiles(cache, "*.zip").Single()));
            Assert.InRange(received, 1, f.Package.Length / 2);
            // The resume asks for the range starting exactly at the bytes already on disk; for
            // example, 150000 kept bytes give "bytes=150000-".
            Assert.Contains("GET quanevel/demo.zip bytes=" + received + "-", f.Server.Requests);
        }

        [Fact]
        public void Download_ResumedFromAServerThatIgnoresRange_KeepsThePackageWhole()
        {
            f.Refresh();
            IQuaneVelUpdateInfo item = f.UpdateManager.Collection.Single();
            f.Server.Hold = new ManualResetEventSlim();
            string cache = Path.Combine(f.DataPath, "UpdateManager", "Files");
            Assert.True(f.UpdateManager.EndStartResumeDownload(f.UpdateManager.BeginStartResumeDownload(item, null, null)));
            Assert.True(clsUpdateFixture.WaitFor(() => item.DownloadProgress >= 40));
            Assert.True(f.UpdateManager.EndPauseDownload(f.UpdateManager.BeginPauseDownload(item, null, null)));
            string part = Directory.GetFiles(cache, "*.tmp").Single();
            Assert.True(clsUpdateFixture.WaitFor(() => Closed(part)));
            // The resume request is then answered with the whole file and no 206 status. The
            // package must come out whole, not as the kept part followed by the full file.
            f.Server.IgnoreRange = true;
            f.Server.Hold.Set();
            f.Server.Hold = null;

            Assert.True(f.UpdateManager.EndStartResumeDownload(f.UpdateManager.BeginStartResumeDownload(item, null, null)));

            Assert.True(clsUpdateFixture.WaitFor(() => item.DownloadState == QuaneVelEnumUpdateInfoDownloadState.ID_AVAILABLE), item.Error);
            // A byte-equal file shows that the download did not simply append the full answer to
            // the kept part.
            Assert.Equal(f.Package, File.ReadAllBytes(Directory.GetFiles(cache, "*.zip").Single()));
        }

        [Fact]
        public void Discard_DeletesTheDownloadedPackage()
        {
            IQuaneVelUpdateInfo item = Download();
            string cache = Path.Combine(f.DataPath, "UpdateManager", "Files");
            Assert.Single(Directory.GetFiles(cache, "*.zip"));

            // Discarding resets the download state and removes the package from the cache.
            Assert.True(f.UpdateManager.EndDiscardPackageDownload(f.UpdateManager.BeginDiscardPackageDownload(item, null, null)));

            Assert.Equal(QuaneVelEnumUpdateInfoDownloadState.ID_NOT_DOWNLOADED, item.DownloadState);
            Assert.Empty(Directory.GetFiles(cache, "*.zip"));
        }

        [Fact]
        public void Install_HandsTheDownloadedPackageToTheInstaller()
        {
            Download();
            // Kernel is set to null so that the fixture does not stop this kernel twice. The host
            // process starts its own kernel on the same data folder and settings key.
            clsUpdateFixture.Stop(f.Kernel);
            f.Kernel = null;
            // The child gets this folder as TMPDIR. The checks below expect the install to happen
            // under it and to leave it empty.
            string temp = Path.Combine(f.DataPath, "temp");
            Directory.CreateDirectory(temp);
            // CodeBase is a file URI, and Uri.LocalPath turns it into a path that mono can run.
            ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + new Uri(typeof(InstallHost).Assembly.CodeBase).LocalPath + "\" \"" + f.DataPath + "\" \"" + f.SettingsPath + "\"");
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            psi.EnvironmentVariables["TMPDIR"] = temp;

            using (Process host = Process.Start(psi))
            {
                // The host writes the package's error after the install (an empty line when there is none).
                System.Threading.Tasks.Task<string> error = host.StandardOutput.ReadLineAsync();
                // The host prints item.Error, so an empty line means the install reported no
                // error; the read gives up after 60 s.
                Assert.True(error.Wait(60000));
                Assert.Equal("", error.Result);
                // The message reports which of the two conditions failed.
                Assert.True(clsUpdateFixture.WaitFor(() => File.Exists(f.Marker) && Directory.GetDirectories(temp).Length == 0, 60),
                    "stub ran: " + File.Exists(f.Marker) + ", left in temp: " + string.Join(", ", Directory.GetFileSystemEntries(temp)));
                // Killing the host after 10 s keeps a hung host from outliving the test.
                if (!host.WaitForExit(10000)) host.Kill();
            }

            // The script writes its own path ($0) into the marker, so this shows where the
            // installer unpacked the package and what $(PATH) became.
            Assert.Equal(Path.Combine(temp, "PWINSTALL", "install.sh"), File.ReadAllText(f.Marker).Trim());
        }
    }
}
