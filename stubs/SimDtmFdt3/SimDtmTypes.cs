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
                    new DeviceClassification(DeviceClassification.ClassificationId.Pressure) { DomainId = "ProcessAutomation" },
                },
            };
        }
    }
}
