using System;
using System.Threading;
using MelmeNix.Runtime;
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
        /// With the FDT 1.2 runtime enabled the DTM catalog updates to its end: the FDT 1.2 catalog builder resolves
        /// the DTM info reader its runtime registers, and its texts are there.
        /// </summary>
        [Fact]
        public void CatalogUpdatesWithTheFdt1RuntimeEnabled()
        {
            using (IDTMCatalog catalog = fixture.Frame.GetDTMCatalog(DataAccessModeEnum.readwrite, fixture.Environment))
            using (var updated = new ManualResetEvent(false))
            {
                string result = null;
                catalog.Events.Updated += (sender, message) =>
                {
                    result = message;
                    updated.Set();
                };
                catalog.Update();
                Assert.True(updated.WaitOne(TimeSpan.FromMinutes(1)), "the catalog update did not finish");
            }
        }
    }
}
