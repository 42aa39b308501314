using System;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Threading;
using System.Xml;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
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
        /// <summary>The file name LoadClrExtensionManifestsAction searches in the ExtensionClr folder: its search pattern is
        /// a hidden string of the first commit, so it is the placeholder made from its id (see CONVENTIONS).</summary>
        public const string ClrExtensionManifestFileName = "#775143550";

        static Fdt3RuntimeFixture()
        {
            MonoWpfShim.Install();
        }

        public Fdt3RuntimeFixture()
        {
            RootFolder = Path.Combine(Path.GetTempPath(), "MelmeNix.DtmRuntime.Fdt3.Tests", Guid.NewGuid().ToString("N"));
            ManifestRoot = Path.Combine(RootFolder, "Fdt3Dtms");
            Directory.CreateDirectory(ManifestRoot);

            // install the stand-in DTM where the runtime searches FDT 3 DTMs, and the CLR extension it loads DTMs with
            DtmFolder = SimDtmFdt3Deployment.Deploy(ManifestRoot);
            WriteClrExtensionManifest(Path.Combine(ManifestRoot, "ExtensionClr"));

            Environment = new TestEnvironment(new FolderDatabase(Path.Combine(RootFolder, "database")));
            Frame = new RuntimeFrameFactory().CreateRuntimeFrame(CreateConfiguration(ManifestRoot));
            Frame.Start(Environment, new UserInformation(), Environment);

            Catalog = Frame.GetDTMCatalog(DataAccessModeEnum.readwrite, Environment);
            CatalogUpdateResult = UpdateCatalog(Catalog);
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

        private string UpdateCatalog(IDTMCatalog catalog)
        {
            using (var updated = new ManualResetEvent(false))
            {
                string result = null;
                catalog.Events.FoundDtm += (sender, args) => FoundDtms++;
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

        /// <summary>The manifest of the (stand-in) FDT 3 CLR extension: its proxy class, the .NET Standard version it hosts.</summary>
        private static void WriteClrExtensionManifest(string folder)
        {
            Directory.CreateDirectory(folder);
            string proxyFolder = Path.GetDirectoryName(typeof(ClrExtensionProxy).Assembly.Location) + Path.DirectorySeparatorChar;
            var netStandard20 = new FdtList<TargetNetStandard> { new TargetNetStandard(new Version(2, 0)) };
            var manifest = new ClrExtensionManifest
            {
                ProxyAssembly = new AssemblyInfo
                {
                    Name = typeof(ClrExtensionProxy).Assembly.GetName().Name,
                    Path = new Uri(proxyFolder),
                    SupportedNetStandardVersions = netStandard20,
                },
                ProxyClassName = typeof(ClrExtensionProxy).FullName,
                TargetNetStandardVersions = netStandard20,
            };

            using (XmlWriter writer = XmlWriter.Create(Path.Combine(folder, ClrExtensionManifestFileName), new XmlWriterSettings { Indent = true }))
            {
                new DataContractSerializer(typeof(ClrExtensionManifest)).WriteObject(writer, manifest);
            }
        }
    }

    [CollectionDefinition(Name)]
    public sealed class Fdt3RuntimeCollection : ICollectionFixture<Fdt3RuntimeFixture>
    {
        public const string Name = "FDT 3 runtime";
    }
}
