// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using System.Globalization;
using Fdt;
using Fdt.Dtm;

namespace SimDtmFdt3
{
    /// <summary>The DTM info and device type info of the stand-in DTM (as its info builder and the DTM report them).</summary>
    public static class SimDtmTypes
    {
        public static DtmInfo CreateDtmInfo(DynamicClassReference dtmRef)
        {
            return new DtmInfo
            {
                Id = SimDtmFdt3Ids.DtmId,
                Name = SimDtmFdt3Ids.DtmName,
                Vendor = SimDtmFdt3Ids.DtmVendor,
                Version = new Version(1, 0, 0, 0),
                FdtVersion = new Version(3, 0, 0, 0),
                DtmRef = dtmRef,
            };
        }

        /// <summary>The types of the DTM: the communication DTM (master of the simulated bus) and the device (a slave on it).</summary>
        public static FdtList<TypeInfo> CreateSupportedTypes()
        {
            return new FdtList<TypeInfo> { CreateGatewayTypeInfo(), CreateDeviceTypeInfo() };
        }

        public static DeviceTypeInfo CreateGatewayTypeInfo()
        {
            var datasetFormat = new DatasetFormat(SimDtmFdt3Ids.DatasetFormatId);
            return new DeviceTypeInfo
            {
                Id = SimDtmFdt3Ids.GatewayTypeId,
                ProductName = SimDtmFdt3Ids.GatewayTypeName,
                ProductManufacturerName = SimDtmFdt3Ids.DtmVendor,
                ProductRevision = "1.0",
                Date = new DateTime(2024, 1, 1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture),
                DtmCategory = DtmCategory.Communication,
                BusCategories = new FdtList<BusCategory>
                {
                    // the communication DTM is the master of the simulated bus (its channel offers it)
                    new BusCategory(SimDtmFdt3Ids.SimBusProtocolId, SimDtmFdt3Ids.SimBusProtocolName, BusCategory.CategoryType.Master),
                },
                DatasetFormats = new DatasetFormats
                {
                    Used = datasetFormat,
                    Supported = new FdtList<DatasetFormat> { datasetFormat },
                    ReadSupported = new FdtList<DatasetFormat> { datasetFormat },
                },
                DeviceClassifications = new FdtList<DeviceClassification>
                {
                    new DeviceClassification(DeviceClassification.ClassificationId.CommunicationAdapter) { DomainId = DeviceClassification.ClassificationDomainId.ProcessAutomation },
                },
            };
        }

        /// <summary>How a device of the simulated bus identifies itself as a SimDevice3 (for the communication DTM's children).</summary>
        public static DeviceIdentInfo CreateDeviceIdentInfo()
        {
            return new DeviceIdentInfo
            {
                ProtocolId = SimDtmFdt3Ids.SimBusProtocolId,
                ManufacturerId = new DeviceIdentValue<string>("MelmeNix") { ProtocolSpecificName = "Manufacturer" },
                DeviceTypeId = new DeviceIdentValue<string>("SimDevice3") { ProtocolSpecificName = "DeviceType" },
                SoftwareRevision = new DeviceIdentValue<string>("1.0") { ProtocolSpecificName = "SoftwareRevision" },
                SupportLevel = 100,
            };
        }

        public static DeviceTypeInfo CreateDeviceTypeInfo()
        {
            var datasetFormat = new DatasetFormat(SimDtmFdt3Ids.DatasetFormatId);
            return new DeviceTypeInfo
            {
                Id = SimDtmFdt3Ids.DeviceTypeId,
                ProductName = SimDtmFdt3Ids.DeviceTypeName,
                ProductManufacturerName = SimDtmFdt3Ids.DtmVendor,
                ProductRevision = "1.0",
                Date = new DateTime(2024, 1, 1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture),
                DtmCategory = DtmCategory.Device,
                BusCategories = new FdtList<BusCategory>
                {
                    // the device is a slave on the simulated bus
                    new BusCategory(SimDtmFdt3Ids.SimBusProtocolId, SimDtmFdt3Ids.SimBusProtocolName, BusCategory.CategoryType.Slave),
                },
                DatasetFormats = new DatasetFormats
                {
                    Used = datasetFormat,
                    Supported = new FdtList<DatasetFormat> { datasetFormat },
                    ReadSupported = new FdtList<DatasetFormat> { datasetFormat },
                },
                DeviceClassifications = new FdtList<DeviceClassification>
                {
                    new DeviceClassification(DeviceClassification.ClassificationId.Pressure) { DomainId = DeviceClassification.ClassificationDomainId.ProcessAutomation },
                },
            };
        }
    }
}
