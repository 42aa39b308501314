// Stand-in FDT 2 DTM: the info builder (IDtmInfoBuilder) of the stand-in communication DTM.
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
    /// The catalog information of the stand-in communication DTM: one device type, the master of
    /// the simulated bus, which offers the SimBus protocol to the devices below it.
    /// </summary>
    public sealed class SimBusDtmInfoBuilder : IDtmInfoBuilder
    {
        public static readonly Guid DtmId = new Guid("6E0D2B1A-93C4-4F58-B0A7-3C1E5D8F2A44");
        public static readonly Guid BusMasterTypeId = new Guid("C4F1A7D2-5B3E-4E96-8D0C-1A2B3C4D5E66");

        public string DtmRootPath { get; private set; }

        public IStaticFunctionInformation StaticFunctions
        {
            get { return null; }
        }

        public static TypeInfo CreateBusMasterType()
        {
            return new DeviceTypeInfo
            {
                Id = BusMasterTypeId,
                ProductName = "Simulated bus master",
                ProductManufacturerName = "Simulation",
                ProductRevision = "1.0",
                DtmCategory = DtmCategory.Communication,
                BusCategories = new FdtList<BusCategory> { new BusCategory(SimCommunicationChannel.SimBusProtocolId, "SimBus", BusCategory.CategoryType.Client) },
                DeviceClassifications = new FdtList<DeviceClassification> { new DeviceClassification(DeviceClassification.ClassificationId.CommunicationAdapter) }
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
                Name = "SimBusFdt2",
                Vendor = "Simulation",
                Version = typeof(SimBusDtmInfoBuilder).Assembly.GetName().Version,
                FdtVersion = new Version(2, 1),
                DtmRef = new DynamicClassReference(SimDtmFdt2Deployment.CreateAssemblyInfo(), typeof(SimBusDtm).FullName)
            };
        }

        public IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FdtList<TypeInfo>>.Start(operation => new FdtList<TypeInfo> { CreateBusMasterType() }, callback, asyncState);
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FdtList<TypeInfo>>.End(asyncResult);
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            return new FdtList<DeviceIdentInfo>();
        }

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
