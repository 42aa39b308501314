using System;
using System.IO;
using System.Linq;
using System.Threading;
using RuntimeExample;
using SimDtmFdt2;
using Xunit;

// The test classes run one after another: Mono 6.8 crashed (SIGSEGV) now and then loading the FDT 2 runtime in
// several threads at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MelmeNix.Runtime.Tests
{
    /// <summary>
    /// A started runtime frame with the FDT 2 runtime, its DTM search pointed at a folder where the stand-in FDT 2 DTMs
    /// are installed (setting AdditionalFdt2DtmPath), and a folder database of its own (a new temporary folder per
    /// test); disposed at the end of the test.
    /// </summary>
    public sealed class RuntimeFixture : IDisposable
    {
        public RuntimeFixture(string enabledFdtVersions = "2")
        {
            Folder = Path.Combine(Path.GetTempPath(), "MelmeNix.Runtime.Tests", Guid.NewGuid().ToString("N"));
            DtmFolder = Path.Combine(Folder, "dtms");
            Directory.CreateDirectory(DtmFolder);
            SimDtmFdt2Deployment.Deploy(DtmFolder);
            Database = new FolderDatabase(Path.Combine(Folder, "database"));
            Environment = new ConsoleEnvironment(Database, false);
            Frame = Start(enabledFdtVersions);
        }

        public string Folder { get; }

        public string DtmFolder { get; }

        public FolderDatabase Database { get; }

        public ConsoleEnvironment Environment { get; }

        public IRuntimeFrame Frame { get; private set; }

        /// <summary>The settings of the runtime frame (DTM user interfaces without AppDomains of their own: Mono has none).</summary>
        public string Configuration(string enabledFdtVersions)
        {
            return "<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"" + enabledFdtVersions + "\"/>"
                + "<add key=\"AdditionalFdt2DtmPath\" value=\"" + System.Security.SecurityElement.Escape(DtmFolder) + "\"/>"
                + "<add key=\"AppDomainCreationMode\" value=\"Off\"/>"
                + "</settings></appSettings></configuration>";
        }

        /// <summary>Disposes the runtime frame and starts a new one with these settings on the same database.</summary>
        public void Restart(string enabledFdtVersions)
        {
            Frame.DisposeRequest(true);
            Frame = Start(enabledFdtVersions);
        }

        /// <summary>The catalog, updated from the installed DTMs (waits for the update to finish).</summary>
        public IDTMCatalog UpdatedCatalog()
        {
            IDTMCatalog catalog = Frame.GetDTMCatalog(DataAccessModeEnum.readwrite, Environment);
            using (var updated = new ManualResetEvent(false))
            {
                catalog.Events.Updated += (sender, message) => updated.Set();
                catalog.Update();
                if (!updated.WaitOne(TimeSpan.FromSeconds(60)))
                {
                    catalog.StopUpdate();
                    throw new TimeoutException("The catalog update did not finish.");
                }
            }

            return catalog;
        }

        /// <summary>The type information of the catalog's device type (a stand-in DTM's).</summary>
        public ITypeInfoProvider TypeInfo(IDTMCatalog catalog, Guid deviceTypeId)
        {
            IDeviceTypeInfoEntry entry = catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(e => e.Id == deviceTypeId);
            return Frame.RuntimeFactory.CreateTypeInfoProvider(entry);
        }

        public void Dispose()
        {
            try
            {
                Frame.DisposeRequest(true);
            }
            finally
            {
                try
                {
                    Directory.Delete(Folder, true);
                }
                catch (IOException)
                {
                }
                catch (UnauthorizedAccessException)
                {
                }
            }
        }

        private IRuntimeFrame Start(string enabledFdtVersions)
        {
            IRuntimeFrame frame = new RuntimeFrameFactory().CreateRuntimeFrame(Configuration(enabledFdtVersions));
            frame.Start(Environment, new UserInformation(), Environment);
            return frame;
        }
    }
}
