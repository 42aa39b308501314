using System.Linq;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime;

namespace MelmeNix.Runtime.Tests.TestRuntime
{
    /// <summary>A device identification of the test runtime's catalog ("manufacturer/type/hardware/software").</summary>
    internal sealed class TestIdentificationEntry : IDeviceIdentificationEntry
    {
        private readonly IDtmCatalogData catalogData;
        private readonly DTMCatalogDataset.DeviceIdentificationRow row;
        private readonly string[] parts;

        public TestIdentificationEntry(IDtmCatalogData catalogData, DTMCatalogDataset.DeviceIdentificationRow row)
        {
            this.catalogData = catalogData;
            this.row = row;
            parts = row.FDTXML.Split('/');
        }

        public string FdtXml => row.FDTXML;

        public string FDTXmlType => row.FDTXmlType;

        public IDeviceTypeInfoEntry DeviceTypes => catalogData.CreateDeviceTypeInfos(new[] { row.DeviceTypeRow }).Single();

        public IdentAttribute ManufacturerId => new SimpleIdentAttribute("IdManufacturer", parts[0]);

        public IdentAttribute DeviceTypeId => new SimpleIdentAttribute("IdType", parts[1]);

        public IdentAttribute BusProtocol => new SimpleIdentAttribute("IdBusProtocol", "test");

        public IdentAttribute ProtocolID => new SimpleIdentAttribute("ProtocolID", GuidConverter.GuidToString(row.ProtocolID));

        public IdentAttribute BusProtocolVersion => new SimpleIdentAttribute("IdBusProtocolVersion", "1");

        public IdentAttribute ProtocolIdentificationProfile => new SimpleIdentAttribute("ProtocolIdentificationProfile", string.Empty);

        public IdentAttribute SoftwareRevision => new SimpleIdentAttribute("IdSoftwareRevision", parts[3]);

        public IdentAttribute HardwareRevision => new SimpleIdentAttribute("IdHardwareRevision", parts[2]);

        public IdentAttribute SupportLevel => new SimpleIdentAttribute("IdSupportLevel", MatchingDeviceResult.ResultRatingTypeRecommended);

        public ICustomIdentAttributes CustomIdentAttributes => null;

        public string SubDeviceType => row.SubDeviceType;

        public bool SupportsFdt1Versions => false;
    }
}
