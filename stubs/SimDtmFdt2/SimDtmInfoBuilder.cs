// Stand-in FDT 2 DTM: the info builder (IDtmInfoBuilder) of the stand-in DTM.
using System;
using System.Drawing;
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace SimDtmFdt2
{
    /// <summary>
    /// The catalog information of the stand-in DTM: one device type, the simulated transmitter.
    /// </summary>
    public sealed class SimDtmInfoBuilder : IDtmInfoBuilder
    {
        public static readonly Guid DtmId = new Guid("0B6C3C0E-4F0F-4C55-8E0B-7E1D9A5C2F11");
        public static readonly Guid DeviceTypeId = new Guid("9A2E51F7-3B84-4D0C-A6E1-4C7B2D9F0E33");

        /// <summary>How the simulated transmitter identifies itself on the SimBus (manufacturer and device type id).</summary>
        public const string ManufacturerId = "Simulation";
        public const string DeviceTypeIdent = "SIM-PT";

        public string DtmRootPath { get; private set; }

        public IStaticFunctionInformation StaticFunctions
        {
            get { return null; }
        }

        public static TypeInfo CreateDeviceType()
        {
            return new DeviceTypeInfo
            {
                Id = DeviceTypeId,
                ProductName = "Simulated pressure transmitter",
                ProductManufacturerName = "Simulation",
                ProductRevision = "1.0",
                DtmCategory = DtmCategory.Device,
                BusCategories = new FdtList<BusCategory> { new BusCategory(SimCommunicationChannel.SimBusProtocolId, "SimBus", BusCategory.CategoryType.Required) },
                DeviceClassifications = new FdtList<DeviceClassification> { new DeviceClassification(DeviceClassification.ClassificationId.Pressure) }
            };
        }

        public void Init(string dtmRootPath, string dtmInitData, ITrace trace)
        {
            DtmRootPath = dtmRootPath;
        }

        public DtmInfo GetDtmInfo()
        {
            return new DtmInfo
            {
                Id = DtmId,
                Name = "SimDtmFdt2",
                Vendor = "Simulation",
                Version = typeof(SimDtmInfoBuilder).Assembly.GetName().Version,
                FdtVersion = new Version(2, 1),
                DtmRef = new DynamicClassReference(SimDtmFdt2Deployment.CreateAssemblyInfo(), typeof(SimDtm).FullName)
            };
        }

        public IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FdtList<TypeInfo>>.Start(
                operation =>
                {
                    if (progress != null)
                    {
                        progress(new ProgressInfo(100), asyncState);
                    }
                    // Only one device type is returned, and CreateDeviceType builds a new TypeInfo
                    // on each call.
                    return new FdtList<TypeInfo> { CreateDeviceType() };
                },
                callback,
                asyncState);
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FdtList<TypeInfo>>.End(asyncResult);
        }

        /// <summary>The simulated transmitter on the SimBus; no identification for other types or protocols.</summary>
        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            var deviceIdents = new FdtList<DeviceIdentInfo>();
            if (typeId == DeviceTypeId && busCategory != null && busCategory.ProtocolId == SimCommunicationChannel.SimBusProtocolId)
            {
                deviceIdents.Add(new DeviceIdentInfo
                {
                    ProtocolId = SimCommunicationChannel.SimBusProtocolId,
                    ManufacturerId = new DeviceIdentValue<string>(ManufacturerId),
                    DeviceTypeId = new DeviceIdentValue<string>(DeviceTypeIdent),
                    HardwareRevision = new DeviceIdentValue<string>("1"),
                    SoftwareRevision = new DeviceIdentValue<string>("1.0"),
                    SupportLevel = 100
                });
            }
            return deviceIdents;
        }

        /// <summary>
        /// This stub provides no icon or bitmap for any id; both methods return null.
        /// </summary>
        public Icon GetFdtIcon(string id)
        {
            return null;
        }

        public Bitmap GetFdtBitmap(string id)
        {
            return null;
        }

        public void Dispose()
        {
        }
    }
}
