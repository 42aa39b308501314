using System.Linq;
using MelmeNix.Runtime;
using SimDtmFdt3;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt3.Tests
{
    [Collection(Fdt3RuntimeCollection.Name)]
    public class RegistrationTests
    {
        private readonly Fdt3RuntimeFixture fixture;

        public RegistrationTests(Fdt3RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        /// <summary>
        /// With FDT 3 set up as the README says (SimDtmFdt3Deployment.Deploy into the folder of LocalManifestRoot, which
        /// also writes the CLR extension's manifest) the catalog update registers the FDT 3 DTM; it is found with its
        /// device type.
        /// </summary>
        [Fact]
        public void CatalogUpdateRegistersAndFindsTheFdt3Dtm()
        {
            IDtmInfoEntry[] dtms = fixture.Catalog.DTMInfoQuery(string.Empty, string.Empty);
            Assert.True(dtms.Any(d => d.Name == SimDtmFdt3Ids.DtmName), "DTM not in the catalog. " + fixture.Environment.Errors());

            IDeviceTypeInfoEntry deviceType = fixture.SimDeviceType;
            Assert.NotNull(deviceType);
            Assert.Equal(SimDtmFdt3Ids.DeviceTypeName, deviceType.Name);
            Assert.Equal(3, deviceType.FdtVersion.Major);
            Assert.NotNull(fixture.SimGatewayType);
            Assert.Contains(fixture.Catalog.ProtocolQuery(string.Empty, string.Empty), p => p.ProtocolId == SimDtmFdt3Ids.SimBusProtocolId);
        }
    }
}
