using System;
using System.IO;
using System.Linq;
using System.Security;
using System.Threading;
using MelmeNix.Runtime;
using RuntimeExample;
using SimDtmFdt2;
using SimDtmFdt3;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    [Collection(Fdt1RuntimeCollection.Name)]
    public class CatalogUpdateTests
    {
        private readonly Fdt1RuntimeFixture fixture;

        public CatalogUpdateTests(Fdt1RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        /// <summary>
        /// With all FDT versions enabled (EnabledFdtVersions "1 2 3"), as the runtime example starts its frame with the
        /// stand-in FDT 2 DTMs and FDT 3 installation in the folders its settings name, the DTM catalog updates to its
        /// end: the FDT 1.2 catalog builder gets the DTM info reader its runtime registers, and the catalog lists the
        /// FDT 2 and FDT 3 DTMs.
        /// </summary>
        [Fact]
        public void CatalogUpdatesWithAllFdtVersionsEnabled()
        {
            string folder = Path.Combine(fixture.RootFolder, "all-versions");
            SimDtmFdt2Deployment.Deploy(Path.Combine(folder, "Fdt2"));
            SimDtmFdt3Deployment.Deploy(Path.Combine(folder, "Fdt3"));
            string configuration = "<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"1 2 3\"/>"
                + "<add key=\"AdditionalFdt2DtmPath\" value=\"" + SecurityElement.Escape(Path.Combine(folder, "Fdt2")) + "\"/>"
                + "<add key=\"LocalManifestRoot\" value=\"" + SecurityElement.Escape(Path.Combine(folder, "Fdt3")) + "\"/>"
                + "<add key=\"AppDomainCreationMode\" value=\"Off\"/>"
                + "</settings></appSettings></configuration>";
            var environment = new TestEnvironment(new FolderDatabase(Path.Combine(folder, "database")));
            IRuntimeFrame frame = new RuntimeFrameFactory().CreateRuntimeFrame(configuration);
            frame.Start(environment, new UserInformation(), environment);
            try
            {
                using (IDTMCatalog catalog = frame.GetDTMCatalog(DataAccessModeEnum.readwrite, environment))
                using (var updated = new ManualResetEvent(false))
                {
                    catalog.Events.Updated += (sender, message) => updated.Set();
                    catalog.Update();
                    Assert.True(updated.WaitOne(TimeSpan.FromMinutes(1)), "the catalog update did not finish");

                    IDeviceTypeInfoEntry[] deviceTypes = catalog.DeviceTypeQuery(string.Empty, string.Empty);
                    Assert.Contains(deviceTypes, d => d.FdtVersion.Major == 2);
                    Assert.Contains(deviceTypes, d => d.FdtVersion.Major == 3);
                }
            }
            finally
            {
                frame.DisposeRequest(true);
            }
        }
    }
}
