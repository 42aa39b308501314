using System.Linq;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt2.Tests
{
    [Collection(Fdt2RuntimeCollection.Name)]
    public class RegistrationTests
    {
        private readonly Fdt2RuntimeFixture fixture;

        public RegistrationTests(Fdt2RuntimeFixture fixture)
        {
            this.fixture = fixture;
        }

        /// <summary>The catalog update registers the FDT 2 DTMs whose manifests are in the searched folder, with their device types.</summary>
        [Fact]
        public void CatalogUpdateRegistersAndFindsTheFdt2Dtms()
        {
            IDtmInfoEntry[] dtms = fixture.Catalog.DTMInfoQuery(string.Empty, string.Empty);
            Assert.True(dtms.Any(d => d.Name == "SimDtmFdt2"), "DTM not in the catalog. " + fixture.Environment.Errors());
            Assert.Contains(dtms, d => d.Name == "SimBusFdt2");

            IDeviceTypeInfoEntry deviceType = fixture.SimDeviceType;
            Assert.NotNull(deviceType);
            Assert.Equal("Simulated pressure transmitter", deviceType.Name);
            Assert.Equal(2, deviceType.FdtVersion.Major);
            Assert.NotNull(fixture.SimBusMasterType);
            Assert.Contains(fixture.Catalog.ProtocolQuery(string.Empty, string.Empty), p => p.ProtocolId == SimCommunicationChannel.SimBusProtocolId);
        }

        /// <summary>The device type of a device identification that the catalog holds is found by that identification.</summary>
        [Fact]
        public void DeviceTypeIsFoundByItsDeviceIdentification()
        {
            var catalog = (IDtmCatalogFdt2)fixture.Catalog;
            var identification = catalog.DeviceIdentInfoByProtocolQuery(SimDtmInfoBuilder.DeviceTypeId, new BusProtocol(SimCommunicationChannel.SimBusProtocolId, null)).First();

            Assert.Equal(SimDtmInfoBuilder.DeviceTypeId, catalog.DeviceTypeQuery(identification).Id);
        }

        /// <summary>A manifest that cannot be read is reported as an error of its file; the other DTMs are registered.</summary>
        [Fact]
        public void UnreadableManifestIsReportedAndSkipped()
        {
            Assert.Contains(fixture.CatalogErrors, e => e.Item1.EndsWith(Fdt2RuntimeFixture.BrokenManifestFile));
            Assert.NotNull(fixture.SimDeviceType);
        }

        /// <summary>A second manifest of a DTM already found (the same DTM id) adds nothing; it is reported as an error.</summary>
        [Fact]
        public void DtmFoundTwiceIsRegisteredOnce()
        {
            Assert.Single(fixture.Catalog.DTMInfoQuery(string.Empty, string.Empty), d => d.Name == "SimDtmFdt2");
            Assert.Single(fixture.Catalog.DeviceTypeQuery(string.Empty, string.Empty), d => d.Id == SimDtmInfoBuilder.DeviceTypeId);
            Assert.Contains(fixture.CatalogErrors, e => e.Item1 == SimDtmInfoBuilder.DtmId.ToString());
        }
    }
}
