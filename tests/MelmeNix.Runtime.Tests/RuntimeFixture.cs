using System;
using System.IO;
using System.Linq;
using System.Threading;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Tests.TestRuntime;
using RuntimeExample;

namespace MelmeNix.Runtime.Tests
{
    /// <summary>
    /// A started runtime frame with the test runtime in version slot 3 and a folder database of its own (a new
    /// temporary folder per test); disposed at the end of the test.
    /// </summary>
    public sealed class RuntimeFixture : IDisposable
    {
        public RuntimeFixture(bool withTestRuntime = true)
        {
            Folder = Path.Combine(Path.GetTempPath(), "MelmeNix.Runtime.Tests", Guid.NewGuid().ToString("N"));
            Database = new FolderDatabase(Folder);
            Environment = new ConsoleEnvironment(Database, false);
            Frame = new RuntimeFrameFactory().CreateRuntimeFrame(Configuration(withTestRuntime));
            Frame.Start(Environment, new UserInformation(), Environment);
        }

        public string Folder { get; }

        public FolderDatabase Database { get; }

        public ConsoleEnvironment Environment { get; }

        public IRuntimeFrame Frame { get; }

        public static string Configuration(bool withTestRuntime)
        {
            return "<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"1 2 3\"/>"
                + (withTestRuntime ? "<add key=\"DtmRuntimeFactoryFdt3\" value=\"" + TestDtmRuntimeFactory.SettingValue + "\"/>" : string.Empty)
                + "</settings></appSettings></configuration>";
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
                    throw new TimeoutException("The catalog update did not finish.");
                }
            }

            return catalog;
        }

        public ITypeInfoProvider TypeInfo(IDTMCatalog catalog, TestDeviceType type)
        {
            IDeviceTypeInfoEntry entry = catalog.DeviceTypeQuery(string.Empty, string.Empty).Single(e => e.Id == type.Id);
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
            }
        }
    }
}
