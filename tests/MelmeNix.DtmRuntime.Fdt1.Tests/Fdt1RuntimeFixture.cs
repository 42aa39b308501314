using System;
using System.IO;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using RuntimeExample;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    /// <summary>The runtime core with only the FDT 1.2 runtime enabled, started with a folder database.</summary>
    public sealed class Fdt1RuntimeFixture : IDisposable
    {
        public Fdt1RuntimeFixture()
        {
            RootFolder = Path.Combine(Path.GetTempPath(), "MelmeNix.DtmRuntime.Fdt1.Tests", Guid.NewGuid().ToString("N"));
            // Mono keeps HKEY_LOCAL_MACHINE below MONO_REGISTRY_PATH, read at the first access: the FDT 1.2 DTMs that
            // the tests register (the catalog reads them from there) go to a registry of their own
            System.Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(RootFolder, "registry"));
            Environment = new TestEnvironment(new FolderDatabase(Path.Combine(RootFolder, "database")));
            Frame = new RuntimeFrameFactory().CreateRuntimeFrame("<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"1\"/>"
                + "</settings></appSettings></configuration>");
            Frame.Start(Environment, new UserInformation(), Environment);
        }

        public string RootFolder { get; }

        internal TestEnvironment Environment { get; }

        public IRuntimeFrame Frame { get; }

        /// <summary>The runtime's aspects (settings, IoC container, logging), as the runtime's parts get them.</summary>
        public IBaseAspects Aspects => (IBaseAspects)Frame;

        public void Dispose()
        {
            try
            {
                Frame?.DisposeRequest(true);
            }
            finally
            {
                try
                {
                    Directory.Delete(RootFolder, true);
                }
                catch (IOException)
                {
                }
            }
        }
    }

    [CollectionDefinition(Name)]
    public sealed class Fdt1RuntimeCollection : ICollectionFixture<Fdt1RuntimeFixture>
    {
        public const string Name = "FDT 1.2 runtime";
    }

    /// <summary>The caller of the runtime: its database and log; no user interface.</summary>
    internal sealed class TestEnvironment : IEnvironment, IMultiUserEnvironment, ILogEventListener
    {
        public TestEnvironment(IDBAdapter2 database)
        {
            Database = database;
        }

        public IDBAdapter2 Database { get; }

        public IEnvironmentGui EnvironmentGui => null;

        public IMultiUserEnvironment MultiUserEnvironment => this;

        public bool DTMDataSynchronizationFailed(string dtmId)
        {
            return false;
        }

        public void LogEvent(LogEvent eventData)
        {
        }

        public void NotifyAuditTrail(AuditTrailEvent eventData)
        {
        }
    }
}
