using MelmeNix.Runtime;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt3.Tests
{
    [Collection(Fdt3RuntimeCollection.Name)]
    public class CatalogBuilderFdt3Tests
    {
        private readonly Fdt3RuntimeFixture fixture;

        public CatalogBuilderFdt3Tests(Fdt3RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        /// <summary>
        /// The stand-in's bus master and device types use the same data set format; the catalog update records the
        /// readable formats of each device type, not only of the first one registered with that format.
        /// </summary>
        [Fact]
        public void CatalogRecordsTheSupportedDataSetFormatsOfEachDeviceType()
        {
            IDeviceTypeInfoEntry gateway = fixture.SimGatewayType;
            IDeviceTypeInfoEntry device = fixture.SimDeviceType;

            Assert.NotEmpty(gateway.SupportedDataSetFormatInfos);
            Assert.NotEmpty(device.SupportedDataSetFormatInfos);
        }
    }
}
