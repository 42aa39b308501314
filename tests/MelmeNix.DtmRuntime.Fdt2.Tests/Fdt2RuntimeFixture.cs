using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Threading;
using MelmeNix.Runtime;
using RuntimeExample;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt2.Tests
{
    /// <summary>
    /// One runtime frame for the tests, started with only the FDT 2 runtime enabled and its DTM search pointed at a
    /// folder of this machine (setting AdditionalFdt2DtmPath) where the stand-in DTMs are installed, beside a manifest
    /// that cannot be read and a second copy of the device DTM's manifest; the DTM catalog is updated once from it.
    /// </summary>
    public sealed class Fdt2RuntimeFixture : IDisposable
    {
        static Fdt2RuntimeFixture()
        {
            MonoWpfShim.Install();
        }

        public Fdt2RuntimeFixture()
        {
            RootFolder = Path.Combine(Path.GetTempPath(), "MelmeNix.DtmRuntime.Fdt2.Tests", Guid.NewGuid().ToString("N"));
            ManifestFolder = Path.Combine(RootFolder, "Fdt2Dtms");
            Directory.CreateDirectory(ManifestFolder);
            DtmFolder = SimDtmFdt2Deployment.Deploy(ManifestFolder);
            File.WriteAllText(Path.Combine(ManifestFolder, BrokenManifestFile), "not a DTM manifest");
            Directory.CreateDirectory(Path.Combine(ManifestFolder, "Copy"));
            File.Copy(Path.Combine(ManifestFolder, SimDtmFdt2Deployment.DtmManifestFile), Path.Combine(ManifestFolder, "Copy", SimDtmFdt2Deployment.DtmManifestFile));

            Environment = new TestEnvironment(new FolderDatabase(Path.Combine(RootFolder, "database")));
            Frame = new RuntimeFrameFactory().CreateRuntimeFrame(CreateConfiguration(ManifestFolder));
            Frame.Start(Environment, new UserInformation(), Environment);

            Catalog = Frame.GetDTMCatalog(DataAccessModeEnum.readwrite, Environment);
            CatalogUpdateResult = UpdateCatalog(Catalog);
            Catalog.Save();
        }

        public const string BrokenManifestFile = "Broken.dtm";

        public string RootFolder { get; }

        public string ManifestFolder { get; }

        public string DtmFolder { get; }

        internal TestEnvironment Environment { get; }

        public IRuntimeFrame Frame { get; }

        public IDTMCatalog Catalog { get; }

        public string CatalogUpdateResult { get; }

        public int FoundDtms { get; private set; }

        /// <summary>The errors the catalog update reported (DTM or file, message).</summary>
        public ConcurrentQueue<Tuple<string, string>> CatalogErrors { get; } = new ConcurrentQueue<Tuple<string, string>>();

        /// <summary>The catalog's entry of the stand-in device DTM's device type.</summary>
        public IDeviceTypeInfoEntry SimDeviceType => DeviceType(SimDtmInfoBuilder.DeviceTypeId);

        /// <summary>The catalog's entry of the stand-in communication DTM's device type (the simulated bus master).</summary>
        public IDeviceTypeInfoEntry SimBusMasterType => DeviceType(SimBusDtmInfoBuilder.BusMasterTypeId);

        /// <summary>
        /// The settings of the runtime frame: the FDT 2 runtime only, DTMs searched also in <paramref name="manifestFolder"/>,
        /// DTM user interfaces loaded without AppDomains of their own (those host the controls in WPF windows, which
        /// Mono does not have; in process the Windows Forms control goes to the caller's window itself).
        /// </summary>
        public static string CreateConfiguration(string manifestFolder)
        {
            return "<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"2\"/>"
                + "<add key=\"AppDomainCreationMode\" value=\"Off\"/>"
                + "<add key=\"AdditionalFdt2DtmPath\" value=\"" + System.Security.SecurityElement.Escape(manifestFolder) + "\"/>"
                + "</settings></appSettings></configuration>";
        }

        public IDeviceTypeInfoEntry DeviceType(Guid id)
        {
            return Catalog.DeviceTypeQuery(string.Empty, string.Empty).FirstOrDefault(d => d.Id == id);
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

        private string UpdateCatalog(IDTMCatalog catalog)
        {
            using (var updated = new ManualResetEvent(false))
            {
                string result = null;
                catalog.Events.FoundDtm += (sender, args) => FoundDtms++;
                catalog.Events.DtmError += (sender, dtm, message) => CatalogErrors.Enqueue(Tuple.Create(dtm, message));
                catalog.Events.Updated += (sender, message) =>
                {
                    result = message;
                    updated.Set();
                };
                catalog.Update();
                if (!updated.WaitOne(TimeSpan.FromMinutes(2)))
                {
                    catalog.StopUpdate();
                    throw new TimeoutException("The catalog update did not finish. " + Environment.Errors());
                }

                return result;
            }
        }
    }

    [CollectionDefinition(Name)]
    public sealed class Fdt2RuntimeCollection : ICollectionFixture<Fdt2RuntimeFixture>
    {
        public const string Name = "FDT 2 runtime";
    }
}
