using System;
using System.IO;
using System.Linq;
using System.Threading;
using MelmeNix.Runtime;
using RuntimeExample;
using SimDtmFdt3;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt3.Tests
{
    /// <summary>
    /// One runtime frame for the tests, started with only the FDT 3 runtime enabled and its DTM search pointed at a
    /// folder of this machine (setting LocalManifestRoot) where the stand-in DTM is installed; the DTM catalog is
    /// updated once from it.
    /// </summary>
    public sealed class Fdt3RuntimeFixture : IDisposable
    {
        static Fdt3RuntimeFixture()
        {
            MonoWpfShim.Install();
        }

        public Fdt3RuntimeFixture()
        {
            RootFolder = Path.Combine(Path.GetTempPath(), "MelmeNix.DtmRuntime.Fdt3.Tests", Guid.NewGuid().ToString("N"));
            ManifestRoot = Path.Combine(RootFolder, "Fdt3Dtms");
            Directory.CreateDirectory(ManifestRoot);

            // install the stand-in DTM and the CLR extension it loads DTMs with where the runtime searches FDT 3 DTMs
            DtmFolder = SimDtmFdt3Deployment.Deploy(ManifestRoot);

            Environment = new TestEnvironment(new FolderDatabase(Path.Combine(RootFolder, "database")));
            Frame = new RuntimeFrameFactory().CreateRuntimeFrame(CreateConfiguration(ManifestRoot));
            Frame.Start(Environment, new UserInformation(), Environment);

            Catalog = Frame.GetDTMCatalog(DataAccessModeEnum.readwrite, Environment);
            Catalog.Events.FoundDtm += (sender, args) => FoundDtms++;
            CatalogUpdateResult = UpdateCatalog();
        }

        public string RootFolder { get; }

        public string ManifestRoot { get; }

        public string DtmFolder { get; }

        internal TestEnvironment Environment { get; }

        public IRuntimeFrame Frame { get; }

        public IDTMCatalog Catalog { get; }

        public string CatalogUpdateResult { get; }

        public int FoundDtms { get; private set; }

        /// <summary>The settings of the runtime frame: the FDT 3 runtime only, DTMs searched in <paramref name="manifestRoot"/>.</summary>
        public static string CreateConfiguration(string manifestRoot)
        {
            return "<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"3\"/>"
                + "<add key=\"LocalManifestRoot\" value=\"" + System.Security.SecurityElement.Escape(manifestRoot) + "\"/>"
                + "</settings></appSettings></configuration>";
        }

        /// <summary>The catalog's entry of the stand-in DTM's device type.</summary>
        public IDeviceTypeInfoEntry SimDeviceType
        {
            get { return Catalog.DeviceTypeQuery(string.Empty, string.Empty).FirstOrDefault(d => d.Id == SimDtmFdt3Ids.DeviceTypeId); }
        }

        /// <summary>The catalog's entry of the stand-in DTM's communication DTM type (the simulated bus).</summary>
        public IDeviceTypeInfoEntry SimGatewayType
        {
            get { return Catalog.DeviceTypeQuery(string.Empty, string.Empty).FirstOrDefault(d => d.Id == SimDtmFdt3Ids.GatewayTypeId); }
        }

        public void Dispose()
        {
            try
            {
                Catalog?.Dispose();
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
                catch (UnauthorizedAccessException)
                {
                }
            }
        }

        /// <summary>Updates the catalog from the installed DTMs (again); the update's message.</summary>
        public string UpdateCatalog()
        {
            using (var updated = new ManualResetEvent(false))
            {
                string result = null;
                DTMCatalogUpdatedEventHandler onUpdated = (sender, message) =>
                {
                    result = message;
                    updated.Set();
                };
                Catalog.Events.Updated += onUpdated;
                try
                {
                    Catalog.Update();
                    if (!updated.WaitOne(TimeSpan.FromMinutes(2)))
                    {
                        Catalog.StopUpdate();
                        throw new TimeoutException("The catalog update did not finish. " + Environment.Errors());
                    }
                }
                finally
                {
                    // a handler of an earlier update would throw (its event is disposed) before this update's is called
                    Catalog.Events.Updated -= onUpdated;
                }

                return result;
            }
        }
    }

    [CollectionDefinition(Name)]
    public sealed class Fdt3RuntimeCollection : ICollectionFixture<Fdt3RuntimeFixture>
    {
        public const string Name = "FDT 3 runtime";
    }
}
