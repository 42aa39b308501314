using System.Collections.Generic;
using System.IO;
using System.Linq;
using MelmeNix.DtmRuntime;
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

        /// <summary>
        /// The catalog records the bus master's protocol (its master category) as supported and the device's (its slave
        /// category) as required, as the FDT 1.2 and FDT 2 catalogs do, so "only compatible devices" matches them.
        /// </summary>
        [Fact]
        public void CatalogRecordsTheMastersProtocolAsSupportedAndTheDevicesAsRequired()
        {
            Assert.Contains(fixture.SimGatewayType.SupportedProtocols, p => p.ProtocolId == SimDtmFdt3Ids.SimBusProtocolId);
            Assert.Contains(fixture.SimDeviceType.RequiredProtocols, p => p.ProtocolId == SimDtmFdt3Ids.SimBusProtocolId);
            Assert.DoesNotContain(fixture.SimDeviceType.SupportedProtocols, p => p.ProtocolId == SimDtmFdt3Ids.SimBusProtocolId);
        }

        /// <summary>
        /// The device type of a device identification that the catalog holds (the bus master lists the identification
        /// of the devices on its protocol) is found by that identification.
        /// </summary>
        [Fact]
        public void DeviceTypeIsFoundByItsDeviceIdentification()
        {
            var catalog = (IDtmCatalogFdt3)fixture.Catalog;
            var identification = catalog.DeviceIdentInfoByProtocolQuery(SimDtmFdt3Ids.GatewayTypeId, new BusProtocol(SimDtmFdt3Ids.SimBusProtocolId, null)).First();

            Assert.Equal(SimDtmFdt3Ids.GatewayTypeId, catalog.DeviceTypeQuery(identification).Id);
        }

        /// <summary>
        /// A DTM manifest that cannot be read is reported (the catalog's DtmError names its file, the update's message
        /// is not empty) and left out; the update finishes with the other DTMs.
        /// </summary>
        [Fact]
        public void CatalogUpdateReportsAnUnreadableManifestAndKeepsTheOtherDtms()
        {
            string brokenFolder = Path.Combine(fixture.ManifestRoot, "Broken");
            string brokenManifest = Path.Combine(brokenFolder, "Broken.dtm");
            Directory.CreateDirectory(brokenFolder);
            File.WriteAllText(brokenManifest, "not a DTM manifest");
            var failedDtms = new List<string>();
            DTMErrorEventHandler dtmError = (sender, dtmId, message) => failedDtms.Add(dtmId);
            fixture.Catalog.Events.DtmError += dtmError;
            try
            {
                string result = fixture.UpdateCatalog();

                Assert.False(string.IsNullOrEmpty(result), "no error in the update's message");
                Assert.Equal(brokenManifest, Assert.Single(failedDtms));
                Assert.NotNull(fixture.SimDeviceType);
            }
            finally
            {
                fixture.Catalog.Events.DtmError -= dtmError;
                Directory.Delete(brokenFolder, true);
            }
        }
    }
}
