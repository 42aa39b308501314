/*
 * Runs the update installer as a separate process on a package built during the test, and checks
 * both the effect of its install command and its clean-up of the temp folder. A second part checks
 * how the command-line parser picks switch values. Each test gets its own folder under the system
 * temp directory: the constructor makes it and Dispose removes it. xUnit creates a new instance
 * for every test, so tests never share files.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;

using PWUpdateInstaller.Classes;
using Xunit;

namespace PWUpdateInstaller.Tests
{
    /// <summary>
    /// The update installer as the update manager starts it: PWUpdateInstaller.exe
    /// /UPDATEDESCRIPTION &lt;file&gt;, and the command-line rules it reads the description with.
    /// </summary>
    public class InstallerTests : IDisposable
    {
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "PWUpdateInstaller Tests " + Guid.NewGuid().ToString("N"));

        public InstallerTests()
        {
            Directory.CreateDirectory(m_Dir);
        }

        public void Dispose()
        {
            // An IOException during clean-up is swallowed, so a file that is still held open does
            // not turn a passed test into a failure.
            try { Directory.Delete(m_Dir, true); } catch (IOException) { }
        }

        [Fact]
        public void Installer_OnADownloadedPackage_RunsItsStubAndRemovesTheTempFolder()
        {
            // The package holds one script under setup/. The assertion further down expects it at
            // PWINSTALL/install.sh in the temp folder, so the unpacked path does not include the
            // setup/ folder.
            using (ZipArchive zip = ZipFile.Open(Path.Combine(m_Dir, "1234.zip"), ZipArchiveMode.Create))
            using (StreamWriter w = new StreamWriter(zip.CreateEntry("setup/install.sh").Open()))
            {
                // The script writes its own path ($0) into the file named by its first argument.
                // The marker file therefore records where $(PATH)/install.sh resolved to.
                w.Write("#!/bin/sh\necho \"$0\" > \"$1\"\n");
            }
            string marker = Path.Combine(m_Dir, "installed.txt");
            string description = Path.Combine(m_Dir, "1234.pwupd");
            // LocalFile names the zip beside the description, and Stub names the program that is
            // handed CmdLine. CmdLine quotes both the script path and the marker path, so paths
            // containing spaces still work.
            File.WriteAllText(description,
                "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<PWUPDATEMANAGER><LOCALINSTALLITEM Id=\"1234\" Caption=\"Demo DTM package\" State=\"ID_AVAILABLE\" LocalFile=\"1234.zip\">" +
                "<INSTALL FileType=\"Zip\" RequiresAdminRights=\"No\" RequiresQuaneVelClose=\"Yes\" Stub=\"/bin/sh\" CmdLine=\"&quot;$(PATH)/install.sh&quot; &quot;" + marker + "&quot;\">" +
                "<FILE Address=\"http://127.0.0.1:1/demo.zip\" /></INSTALL></LOCALINSTALLITEM></PWUPDATEMANAGER>");
            string temp = Path.Combine(m_Dir, "temp");
            Directory.CreateDirectory(temp);
            // Runs the installer assembly under mono with the description path quoted. TMPDIR
            // moves the installer's temp folder into the test folder so its clean-up can be
            // checked.
            ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + new Uri(typeof(clsCmdLine).Assembly.CodeBase).LocalPath + "\" /UPDATEDESCRIPTION \"" + description + "\"");
            psi.UseShellExecute = false;
            psi.EnvironmentVariables["TMPDIR"] = temp;

            using (Process installer = Process.Start(psi))
            {
                // Waits at most 60 seconds, so a hanging installer fails the test instead of
                // blocking the run.
                Assert.True(installer.WaitForExit(60000));
                Assert.Equal(0, installer.ExitCode);
            }

            // For example, with temp at <dir>/temp the marker must read
            // <dir>/temp/PWINSTALL/install.sh. Trim drops the newline that echo appends.
            Assert.Equal(Path.Combine(temp, "PWINSTALL", "install.sh"), File.ReadAllText(marker).Trim());
            // The unpacked folder must be gone afterwards, leaving TMPDIR empty.
            Assert.Empty(Directory.GetFileSystemEntries(temp));
        }

        /// <summary>
        /// The cases cover a quoted program path and a value containing spaces, and a dash prefix
        /// with '=' and a lower-case name, which shows names match regardless of case. A switch
        /// without a value gives an empty value. A value starting with '/' is read as a new switch,
        /// which leaves the value empty. A repeated switch gives its last value.
        /// </summary>
        [Theory]
        [InlineData("\"C:\\Program Files\\QuaneVel\\PWUpdateInstaller.exe\" /UPDATEDESCRIPTION \"C:\\Update Cache\\1234.pwupd\"", "UPDATEDESCRIPTION", "C:\\Update Cache\\1234.pwupd")]
        [InlineData("PWUpdateInstaller.exe -updatedescription=/cache/1234.pwupd", "UPDATEDESCRIPTION", "/cache/1234.pwupd")]
        [InlineData("PWUpdateInstaller.exe /SILENT /UPDATEDESCRIPTION 1234.pwupd", "UPDATEDESCRIPTION", "1234.pwupd")]
        [InlineData("PWUpdateInstaller.exe /SILENT /UPDATEDESCRIPTION 1234.pwupd", "SILENT", "")]
        [InlineData("PWUpdateInstaller.exe /UPDATEDESCRIPTION /cache/1234.pwupd", "UPDATEDESCRIPTION", "")]
        [InlineData("PWUpdateInstaller.exe /UPDATEDESCRIPTION a.pwupd /UPDATEDESCRIPTION b.pwupd", "UPDATEDESCRIPTION", "b.pwupd")]
        public void CommandLine_GivesTheValueOfANamedSwitch(string cmdline, string name, string value)
        {
            Assert.Equal(value, new clsCmdLine(cmdline).GetCmdLineEntry(name).Value);
        }

        [Fact]
        public void CommandLine_WithoutTheSwitch_HasNoEntry()
        {
            // A bare argument without a switch prefix creates no entry, and asking for an absent
            // name gives null rather than an empty entry.
            Assert.Null(new clsCmdLine("PWUpdateInstaller.exe 1234.pwupd").GetCmdLineEntry("UPDATEDESCRIPTION"));
        }
    }
}
